' Lets the user edit key assignments through a form, working on a copy (_configEdit) of the
' committed table (_config) so that nothing changes until OK is pressed. Each button or checkbox
' handler writes one entry into the copy, flags the change and switches the profile combo back to
' "(Custom)". OK copies the edits into _config and then writes them to the StateInfo store through
' SaveToReg. Profiles are .cfg text files under the startup path. Export writes them, the combo
' loads them on top of the defaults, and EnumFiles lists them after two fixed entries.
Partial Public Class CKeyAssign
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by every edit to _configEdit and checked by btnOk_Click to decide whether to commit.
    ''' </summary>
    Private _changedL As Boolean    'レジストリ書き込みが必要
    ''' <summary>
    ''' Set when OK commits edits; SaveToReg does nothing while it is False.
    ''' </summary>
    Private _changedS As Boolean    'ファイル書き込みが必要

    ''' <summary>
    ''' Appended directly to Application.StartupPath, so the leading backslash supplies the
    ''' separator and the trailing one lets a file name follow.
    ''' </summary>
    Private Const SAVE_PATH As String = "\key assignments\"

    ''' <summary>
    ''' Reads the committed table, not pending edits, so callers see changes only after OK.
    ''' </summary>
    Public Default ReadOnly Property Item(ByVal keyIndex As EKeyIndex) As Integer
        Get
            Return _config(keyIndex)
        End Get
    End Property

    ''' <summary>
    ''' The control's Tag is looked up in _keyIndex to find which entry to change.
    ''' </summary>
    Private Sub btn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPp.Click, btnPn.Click, BtnPh.Click, btnBr.Click, btnBa.Click, btnBe.Click, btnOp.Click, btnOn.Click, btnOs.Click, btnOe.Click, btnRf.Click, btnRn.Click, btnRb.Click, btnHorn1.Click, btnHorn0.Click, btnHorn2.Click, btnConst.Click, btnAts0.Click, btnAts1.Click, btnAts2.Click, btnAts4.Click, btnAts5.Click, btnSwNum.Click, btnAts3.Click, btnAts7.Click, btnAts6.Click, btnAts9.Click, btnHideTable.Click, btnAts12.Click, btnAts13.Click, btnAts14.Click, btnZoomTable.Click, btnAts15.Click, btnAts8.Click, btnAts11.Click, btnAts10.Click, btnHome.Click, btnUp.Click, btnDown.Click, btnRight.Click, btnLeft.Click, btnZoomin.Click, btnZoomout.Click
        _input.TopMost = Me.TopMost

        _input.ShowDialog()

        Dim key_new As Windows.Forms.Keys = _input.KeyCode
        ' Escape cancels, leaving the entry and the change flags untouched.
        If key_new = Windows.Forms.Keys.Escape Then Return
        _configEdit(CInt(_keyIndex(CType(sender, System.Windows.Forms.Control).Tag))) = key_new
        _changedS = True
        ' Marks the current values as no longer matching the Default entry or a saved file.
        cbProfile.SelectedIndex = 0
        CType(sender, System.Windows.Forms.Control).Text = key_new.ToString
    End Sub

    ''' <summary>
    ''' Edits start from the committed values. EnumFiles selects index 0, whose handler loads
    ''' nothing, so the copy survives.
    ''' </summary>
    Private Sub frmKeyAssign_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _config.CopyTo(_configEdit, 0)
        _changedS = False
        ShowConfig()
        EnumFiles()
    End Sub

    ''' <summary>
    ''' Writes _config, not _configEdit, so it only stores anything after btnOk_Click has copied the
    ''' edits across.
    ''' </summary>
    Private Sub SaveToReg()
        If _changedL = False Then Return

        If StateInfo.OpenWritable = False Then Return

        For i As Integer = 0 To _keyUBound

            StateInfo.SetValue(_keynames(i), _config(i))

        Next

        StateInfo.Close()
    End Sub

    ''' <summary>
    ''' The matching _default entry is passed with each name to StateInfo.GetValue.
    ''' </summary>
    Private Sub LoadFromReg()
        StateInfo.Open()

        For i As Integer = 0 To _keyUBound
            _config(i) = CType(StateInfo.GetValue(_keynames(i), _default(i)), Integer)
        Next

        StateInfo.Close()
    End Sub

    Private Sub chk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRet.Click, chkPw.Click, chkRev.Click, chkOne.Click
        ' A checked box is stored as 1 and an unchecked one as 0; ShowConfig treats any nonzero
        ' value as checked.
        _configEdit(CInt(_keyIndex(CType(sender, System.Windows.Forms.Control).Tag))) = CInt(IIf(CType(sender, System.Windows.Forms.CheckBox).Checked, 1, 0))
        _changedS = True
        cbProfile.SelectedIndex = 0
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Without edits _changedL stays as it was, and SaveToReg skips the write.
        If _changedS Then
            _configEdit.CopyTo(_config, 0)
            _changedL = True
        End If
        SaveToReg()

    End Sub

    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim filename As String
        With New CInputBox
            .DefaultExtension = ".cfg"
            .TopMost = Me.TopMost
            If (.ShowDialog() <> Windows.Forms.DialogResult.OK) Then Exit Sub
            filename = .Filename
        End With

        ' Exports the pending edits in _configEdit, not the committed table. EnumFiles then
        ' refreshes the list and resets the selection to "(Custom)".
        If SaveToFile(Application.StartupPath & SAVE_PATH & filename) = False Then
            MessageBox.Show("Could not export the key assignments.", "Export Key Assignments", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        EnumFiles()

    End Sub

    ''' <summary>
    ''' Returns False only when the file cannot be opened. If a write fails, the writer is still
    ''' closed, but the exception reaches the caller.
    ''' </summary>
    Private Function SaveToFile(ByVal filename As String) As Boolean
        Dim sw As System.IO.StreamWriter

        Try
            sw = New System.IO.StreamWriter(filename, False)
        Catch
            Return False
        End Try

        SaveToFile = False
        Try
            For i As Integer = 0 To _keyUBound


                ' One "name = value" line per entry, in index order, which loadFromFile reads
                ' back.
                sw.WriteLine(_keynames(i) & " = " & CStr(_configEdit(i)))

            Next
            SaveToFile = True
        Finally
            sw.Close()
        End Try

    End Function

    ''' <summary>
    ''' Delete is enabled only for file entries (index 2 and above), so the selected text is a file
    ''' name without its extension.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim filename As String = CStr(cbProfile.SelectedItem)
        If MessageBox.Show("Are you sure to want to delete """ & filename & """?", "Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Exit Sub
        If DeleteProfile(filename) Then
            EnumFiles()
        Else
            MessageBox.Show("Could not delete the key assignments.", "Delete", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' FileInfo.Delete does not throw for a missing file, so a missing profile still returns True.
    ''' </summary>
    Private Function DeleteProfile(ByVal filename As String) As Boolean
        Try
            Dim i As New System.IO.FileInfo(Application.StartupPath & SAVE_PATH & filename & ".cfg")
            i.Delete()
        Catch
            Return False
        End Try
        Return True 'インテリセンス=GODを満足させなきゃならない
    End Function

    Private Sub loadFromFile(ByVal filename As String, ByVal cfg() As Integer)
        Dim line As String
        Dim key As String
        Dim value As String
        ' An exception from opening the file reaches the caller, which reports it.
        Using r As New IO.StreamReader(filename)
            Do

                line = r.ReadLine()
                If line Is Nothing Then Exit Do
                Parse.Parse.SplitStatment(line, key, value)
                Try
                    ' Unknown keys and values that do not convert to Integer are skipped. Entries
                    ' absent from the file keep their previous values, which the caller has set to
                    ' the defaults.
                    cfg(CInt(_keyIndex(key))) = CInt(value)
                Catch
                    '知らないキー
                End Try
            Loop
        End Using
    End Sub

    Private Sub cbProfile_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbProfile.SelectedIndexChanged
        Dim filename As String
        Dim ex As Exception
        ' The cases depend on EnumFiles putting "(Custom)" at 0 and "(Default)" at 1.
        Select Case cbProfile.SelectedIndex
            ' Keeps the current edits. This branch also runs when an edit handler or EnumFiles
            ' resets the index.
            Case 0 'Custom
                btnDelete.Enabled = False
            Case 1 'Default
                _default.CopyTo(_configEdit, 0)
                _changedS = True
                ShowConfig()
                btnDelete.Enabled = False
            Case Else
                ' Defaults go in first, so a file that omits entries, or fails partway through,
                ' leaves those entries at their defaults.
                _default.CopyTo(_configEdit, 0)
                _changedS = True
                filename = Application.StartupPath & SAVE_PATH & cbProfile.SelectedItem & ".cfg"
                Try
                    loadFromFile(filename, _configEdit)
                Catch ex
                    MessageBox.Show(filename & vbCrLf & ex.Message, "Load Key Assignments", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                ShowConfig()
                btnDelete.Enabled = True
        End Select
    End Sub

    Private Sub EnumFiles()
        ' DirectoryInfo.GetFiles throws if the folder does not exist.
        Dim di As New System.IO.DirectoryInfo(Application.StartupPath & SAVE_PATH)
        Dim fi As System.IO.FileInfo
        Dim fia As System.IO.FileInfo() = di.GetFiles("*.cfg")
        cbProfile.Items.Clear()
        cbProfile.Items.Add("(Custom)")
        cbProfile.Items.Add("(Default)")
        For Each fi In fia
            cbProfile.Items.Add(System.IO.Path.GetFileNameWithoutExtension(fi.FullName))
        Next
        ' Fires cbProfile_SelectedIndexChanged with index 0, which disables Delete.
        cbProfile.SelectedIndex = 0
    End Sub

    Private Sub ShowConfig()
        ' Only scans controls nested as TabControl, then TabPage, then GroupBox. Controls without
        ' a Tag are skipped.
        For Each tc As Windows.Forms.Control In Me.Controls
            If TypeOf tc Is System.Windows.Forms.TabControl Then
                For Each tp As Windows.Forms.TabPage In tc.Controls
                    For Each gb As Windows.Forms.Control In tp.Controls
                        If TypeOf gb Is System.Windows.Forms.GroupBox Then
                            For Each btn As Windows.Forms.Control In gb.Controls
                                If Not btn.Tag Is Nothing Then
                                    If TypeOf btn Is Windows.Forms.CheckBox Then
                                        CType(btn, System.Windows.Forms.CheckBox).Checked = _configEdit(CInt(_keyIndex(btn.Tag))) <> 0
                                    Else
                                        ' Non-checkbox controls show the stored integer as a Keys
                                        ' name.
                                        btn.Text = CType(_configEdit(CInt(_keyIndex(btn.Tag))), Windows.Forms.Keys).ToString
                                    End If
                                End If
                            Next
                        End If
                    Next
                Next
            End If
        Next
        ' chkRet is refreshed explicitly, wherever it sits in the control tree.
        chkRet.Checked = _configEdit(CInt(_keyIndex(chkRet.Tag))) <> 0
    End Sub

    ''' <summary>
    ''' Values run from 0 to 46 without gaps, so each one can index the configuration arrays.
    ''' </summary>
    Public Enum EKeyIndex As Integer
        p_p = 0
        p_n = 1
        p_h = 2
        p_j = 3
        b_r = 4
        b_a = 5
        b_e = 6
        autoret = 7
        s_p = 8
        s_n = 9
        s_s = 10
        s_e = 11
        s_j = 12
        r_f = 13
        r_n = 14
        r_b = 15
        r_j = 16
        atp0 = 17
        atp1 = 18
        atp2 = 19
        atp3 = 20
        atp4 = 21
        atp5 = 22
        atp6 = 23
        atp7 = 24
        atp8 = 25
        atp9 = 26
        atp10 = 27
        atp11 = 28
        atp12 = 29
        atp13 = 30
        atp14 = 31
        atp15 = 32
        horn0 = 33
        horn1 = 34
        horn2 = 35
        constspd = 36
        up = 37
        down = 38
        left = 39
        right = 40
        home = 41
        zoomin = 42
        zoomout = 43
        looktable = 44
        hidetable = 45
        num = 46
    End Enum
End Class
