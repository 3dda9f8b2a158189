Imports System.IO

''' <summary>
''' Converts an old panel.cfg into panel2.cfg. The old file holds sections of "key = value" lines:
''' [Panel] (written as [This]), [Needle], [PilotLamp] and [DigitalNumber]. Background and Image
''' become DaytimeImage, NightBackground and NightImage become NighttimeImage; other keys keep
''' their names. The images are copied beside the new file, taken from Path when the train folder
''' lacks them. A power [DigitalNumber] without Interval gets one frame per notch 0..PowerCount.
''' </summary>
Public Class CPanelCfg
    ''' <summary>
    ''' Name is the header line lowercased with its brackets kept, and Keys holds each key and value
    ''' pair in the order it was read.
    ''' </summary>
    Private Class Section
        Public Name As String
        Public Keys As New List(Of String())
    End Class

    ''' <summary>
    ''' The old file's folder with a trailing backslash, which copyImage searches first; _path is
    ''' the second place it looks.
    ''' </summary>
    Private _dir As String
    Private _path As String
    Private _powerCount As Integer
    Private _sections As New List(Of Section)

    Public WriteOnly Property Path() As String
        Set(ByVal Value As String)
            _path = Value
        End Set
    End Property

    Public WriteOnly Property PowerCount() As Integer
        Set(ByVal Value As Integer)
            _powerCount = Value
        End Set
    End Property

    ''' <summary>
    ''' Sections are appended, so reading a second file adds to those already held. Lines that come
    ''' before the first header are dropped.
    ''' </summary>
    Public Sub ReadFromFile(ByVal filename As String)
        _dir = System.IO.Path.GetDirectoryName(filename) + "\"
        For Each line As String In File.ReadAllLines(filename)
            Dim s As String = Parse.Parse.InStatment(line)
            If s.StartsWith("[") Then
                _sections.Add(New Section With {.Name = s.ToLower})
            ElseIf s.Length <> 0 AndAlso _sections.Count <> 0 Then
                Dim key As String = Nothing
                Dim value As String = Nothing
                Parse.Parse.SplitStatment(s, key, value)
                ' Each pair goes to the section opened most recently.
                _sections(_sections.Count - 1).Keys.Add(New String() {key, value})
            End If
        Next
    End Sub

    ''' <summary>
    ''' ReadFromFile has to run first, and Path and PowerCount should be set before this call. An
    ''' existing file at newFilename is overwritten.
    ''' </summary>
    Public Sub Upgrade(ByVal newFilename As String)
        Dim dir As String = System.IO.Path.GetDirectoryName(newFilename) + "\"
        Using w As New StreamWriter(newFilename)
            w.WriteLine("Version 1.0")
            For Each sec As Section In _sections
                ' Every header other than [panel] is written as it was read, in lowercase.
                w.WriteLine(If(sec.Name = "[panel]", "[This]", sec.Name))
                Dim img As String = Nothing
                Dim power, interval As Boolean
                For Each kv As String() In sec.Keys
                    Dim key As String = kv(0)
                    Dim value As String = kv(1)
                    Select Case key
                        Case "background", "image"
                            key = "daytimeimage"
                        Case "nightbackground", "nightimage"
                            key = "nighttimeimage"
                    End Select
                    ' Any key ending in "image" after the rename has its file copied. The value it
                    ' writes is the bare file name when the copy succeeds.
                    If key.EndsWith("image") Then value = copyImage(value, dir)
                    If key = "daytimeimage" Then img = dir + value
                    If key = "subject" Then power = value.ToLower = "power"
                    If key = "interval" Then interval = True
                    w.WriteLine("{0} = {1}", key, value)
                Next
                ' For example, with a daytime image 320 px high and PowerCount 4, the interval is
                ' 320 \ 5 = 64.
                If sec.Name = "[digitalnumber]" AndAlso power AndAlso Not interval AndAlso File.Exists(img) Then
                    Using st As Stream = File.OpenRead(img), b As Image = Image.FromStream(st)
                        w.WriteLine("interval = {0}", b.Height \ (_powerCount + 1))
                    End Using
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' A name with a folder part, such as "img\a.bmp", is copied as "a.bmp" and overwrites any file
    ''' of that name. When the file is in neither folder, the name comes back unchanged and nothing
    ''' is copied.
    ''' </summary>
    Private Function copyImage(ByVal name As String, ByVal dir As String) As String
        Dim src As String = _dir + name
        If Not File.Exists(src) Then src = _path + name
        If Not File.Exists(src) Then Return name
        Dim dest As String = name.Substring(name.LastIndexOfAny("\/".ToCharArray) + 1)
        File.Copy(src, dir + dest, True)
        Return dest
    End Function

    Public Sub Dispose()
        _sections.Clear()
    End Sub
End Class
