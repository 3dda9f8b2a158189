/*
 * Writes a sound configuration text file that lists, section by section, the WAV files a vehicle
 * uses. Generate writes fixed section headers and calls writeLine for each entry. writeLine checks
 * whether the WAV exists under SearchDirectory, writes "key = file" only if it does, and returns
 * the result so Generate can fall back to a generic file. SearchDirectory and AutoBrake are read
 * during Generate, so set them before calling it.
 */
using System;

namespace scfggen
{
    public class SoundCfgGen
    {
        /// <summary>
        /// Each WAV name is appended to this by plain concatenation, so it needs a trailing
        /// separator; the empty default checks paths relative to the working directory.
        /// </summary>
        private string _directory = "";
        private bool _autoBrake = false;
        public SoundCfgGen()
        {
        }
        public void Generate(string filename)
        {
            string outputDirectory = System.IO.Path.GetDirectoryName(filename);
            // GetDirectoryName yields an empty string for a bare file name, so creation is skipped
            // then; otherwise any missing parent folders are created.
            if (!string.IsNullOrEmpty(outputDirectory)) System.IO.Directory.CreateDirectory(outputDirectory);
            // Passing false overwrites any existing file instead of appending to it.
            System.IO.StreamWriter st = new System.IO.StreamWriter(filename, false);
            st.WriteLine("Version 1.0");
            st.WriteLine("[Run]");
            // Keys run from 0 to 15, and an index whose WAV is missing is skipped, which can leave
            // gaps in the numbering.
            for (int i = 0; i < 16; i++) { this.writeLine(st, i.ToString(), "Run" + i + ".wav"); }
            st.WriteLine("[Flange]");
            for (int i = 0; i < 16; i++) { this.writeLine(st, i.ToString(), "Flange" + i + ".wav"); }
            st.WriteLine("[Motor]");
            for (int i = 0; i < 16; i++) { this.writeLine(st, i.ToString(), "Motor" + i + ".wav"); }
            st.WriteLine("[Switch]");
            this.writeLine(st, "0", "Point.wav");
            st.WriteLine("[Ats]");
            string[] label = new string[] { "Ats", "AtsCnt", "Ding", "Eb", "ToAtc", "ToAts", "Halt", "Passage" };
            // The key is the position in the array, so Ding.wav gets key 2.
            for (int i = 0; i < label.Length; i++) { this.writeLine(st, i.ToString(), label[i] + ".wav"); }
            st.WriteLine("[Buzzer]");
            this.writeLine(st, "Correct", "Adjust.wav");
            st.WriteLine("[Brake]");
            // Tries the specific file first; if it is absent, the same key is written with
            // Air.wav, and if neither exists the key is left out.
            if (!this.writeLine(st, "BC Release High", "AirHigh.wav")) this.writeLine(st, "BC Release High", "Air.wav");
            this.writeLine(st, "BC Release", "Air.wav");
            if (!this.writeLine(st, "BC Release Full", "AirZero.wav")) this.writeLine(st, "BC Release Full", "Air.wav");
            this.writeLine(st, "Emergency", "EmrBrake.wav");
            // With AutoBrake set, Brake.wav goes under [Brake] as BP Decomp; otherwise it is
            // listed twice under a separate [Brake Handle] section.
            if (this._autoBrake)
            {
                this.writeLine(st, "BP Decomp", "Brake.wav");
            }
            else
            {
                st.WriteLine("[Brake Handle]");
                this.writeLine(st, "Min", "Brake.wav");
                this.writeLine(st, "Release", "Brake.wav");
            }
            st.WriteLine("[Compressor]");
            this.writeLine(st, "Release", "CpEnd.wav");
            this.writeLine(st, "Loop", "CpLoop.wav");
            this.writeLine(st, "Attack", "CpStart.wav");
            st.WriteLine("[Door]");
            if (!this.writeLine(st, "Open Left", "DoorOpnL.wav")) this.writeLine(st, "Open Left", "DoorOpn.wav");
            if (!this.writeLine(st, "Open Right", "DoorOpnR.wav")) this.writeLine(st, "Open Right", "DoorOpn.wav");
            if (!this.writeLine(st, "Close Left", "DoorClsL.wav")) this.writeLine(st, "Close Left", "DoorCls.wav");
            if (!this.writeLine(st, "Close Right", "DoorClsR.wav")) this.writeLine(st, "Close Right", "DoorCls.wav");
            st.WriteLine("[Horn]");
            this.writeLine(st, "Primary", "Klaxon0.wav");
            this.writeLine(st, "Secondary", "Klaxon1.wav");
            this.writeLine(st, "Music", "Klaxon2.wav");
            st.WriteLine("[Suspension]");
            this.writeLine(st, "Left", "SpringL.wav");
            this.writeLine(st, "Right", "SpringR.wav");
            st.WriteLine("[Others]");
            this.writeLine(st, "Noise", "Loop.wav");
            this.writeLine(st, "Shoe", "Rub.wav");
            st.WriteLine("[Pilot Lamp]");
            this.writeLine(st, "On", "Leave.wav");
            st.Close();
        }
        /// <summary>
        /// Writes nothing and returns false when the file is missing, which the caller uses to
        /// choose a fallback.
        /// </summary>
        private bool writeLine(System.IO.StreamWriter sw, string propertyName, string filename)
        {
            bool v = System.IO.File.Exists(this._directory + filename);
            if (v) sw.WriteLine(propertyName + " = " + filename);
            return v;
        }
        public string SearchDirectory
        {
            get { return this._directory; }
            set { this._directory = value; }
        }
        public bool AutoBrake
        {
            get { return this._autoBrake; }
            set { this._autoBrake = value; }
        }
    }
}
