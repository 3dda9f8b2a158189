' Builds the 3D scene for the main form, handles its shutdown, and turns controller input into
' driving state each time it is polled. createMeshBuilder makes the train frame, its lights and
' the procedural meshes: the backdrop, speed limit signs and stop markers. createDefaultMesh loads
' beacon, pole and signal models from the Default folder. Both return False at the first asset
' that fails, so later fields stay unset and callers must check the result. ctrlHandle reads the
' notch state in _mascon into the indicator, then sets the constant-speed and constant-brake
' flags.
Imports System.ComponentModel
Imports DxVBLib
Imports System.Drawing
Imports System.Math
Imports System.Timers
Imports System.IO

Partial Public Class CMainForm
    Inherits CD3dForm

    Private Sub deleteTempFiles()
        ' A missing directory is a no-op; only files directly inside are deleted, so
        ' subdirectories stay.
        If Not Directory.Exists(_bveTempDir) Then Exit Sub
        For Each tempFile As String In Directory.GetFiles(_bveTempDir)
            File.Delete(tempFile)
        Next
    End Sub

    Private Sub CMainForm_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        ' With no document open the form closes without a prompt.
        If Not _docOpened Then Exit Sub

        ' Sound and panel playback are stopped before the modal question so nothing plays while it
        ' waits.
        suspendSound()
        m_Panel.StopAll()
        _viewer.StopAll()

        ' The prompt text is the list box item at DialogTexts.Quit, with the application title
        ' filled into its format placeholder.
        If MessageBox.Show(String.Format(lbErrors.Items(DialogTexts.Quit), APPTITLE), APPTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
            e.Cancel = True
            ' Answering No cancels the close and calls restore; on Yes the stopped sound is left
            ' stopped.
            restore()
        End If
    End Sub

#Region "  Privat Procedure  "

#Region "  Make Mesh   "

    Private Function createMeshBuilder() As Boolean
        Dim i As Integer
        Dim mb As Direct3DRMMeshBuilder3
        Dim material As Direct3DRMMaterial2
        Dim tex As Direct3DRMTexture3

        m_trainFrame = m_rm.CreateFrame(m_rootFrame)
        m_trainFrame.SetSceneFogMode(CONST_D3DRMFOGMODE.D3DRMFOG_LINEAR)

        fmBase = m_rm.CreateFrame(m_trainFrame)
        fmBase.SetPosition(m_trainFrame, 0, 0, 0)
        ' Both lights start black, so their colours must be set elsewhere before meshes under
        ' fmBase are lit.
        _ambientLight = m_rm.CreateLightRGB(CONST_D3DRMLIGHTTYPE.D3DRMLIGHT_AMBIENT, 0, 0, 0)
        fmBase.AddLight(_ambientLight)
        _directionalLight = m_rm.CreateLightRGB(CONST_D3DRMLIGHTTYPE.D3DRMLIGHT_DIRECTIONAL, 0, 0, 0)
        fmLight = m_rm.CreateFrame(fmBase)
        fmLight.AddLight(_directionalLight)

        _mbBack = m_rm.CreateMeshBuilder()
        With _mbBack
            Dim size As New PointF

            ' Acos(-1) is pi, so the half-width is about 628.3 and size.Y about 78.5: the quad
            ' spans x ±628.3 and y −78.5 to 235.6 at z 600, a 4:1 rectangle.
            size.X = Acos(-1) * 200
            size.Y = size.X / 8

            .AddVertex(-size.X, 3 * size.Y, 600)
            .AddVertex(size.X, 3 * size.Y, 600)
            .AddVertex(size.X, -size.Y, 600)
            .AddVertex(-size.X, -size.Y, 600)

            AddFace(_mbBack, 0, 1, 2, 3)
            .GenerateNormals()
            .SetPerspective()
        End With
        material = m_rm.CreateMaterial(0)
        ' A white emissive material lights the backdrop fully even while the scene lights are
        ' black.
        material.SetEmissive(1, 1, 1)
        _mbBack.SetMaterial(material)
        m_trainFrame.AddVisual(_mbBack)

        mbSignaler = m_rm.CreateMeshBuilder
        With mbSignaler
            Cylinder(mbSignaler, 6, 0.08F, 0.08F, 6)
            .Translate(0, 2, 0)
            .SetColor(CreateColorArgb(176, 176, 176))
        End With
        For i = 0 To SIGCNT - 1
            m_sig(i) = New CSignal
        Next

        mb = m_rm.CreateMeshBuilder
        With mb
            ' The sign plate is 0.6 wide, from y 1.52 to 2 at z −0.3; this one builder is
            ' retextured on each pass and cloned, so each mbLimit(i) keeps its own texture.
            .AddVertex(-0.3, 1.52, -0.3)
            .AddVertex(-0.3, 2, -0.3)
            .AddVertex(0.3, 2, -0.3)
            .AddVertex(0.3, 1.52, -0.3)
            AddFace(mb, 0, 1, 2, 3)
            .GenerateNormals()
        End With
        For i = 0 To 2
            With mb
                If Not loadTextureSafe(tex, Application.StartupPath & "\Default\LimitBg" & CStr(i) & ".bmp") Then Return False
                .SetTexture(tex)
                ' Vertex 0, the bottom-left corner, gets texture (0,1) and vertex 1, top-left,
                ' gets (0,0), so the bitmap's top row sits at the top of the quad.
                .SetTextureCoordinates(0, 0, 1)
                .SetTextureCoordinates(1, 0, 0)
                .SetTextureCoordinates(2, 1, 0)
                .SetTextureCoordinates(3, 1, 1)
            End With
            mbLimit(i) = CType(mb.CloneObject, Direct3DRMMeshBuilder3)
            mbLimit(i).SetPerspective()
        Next

        With mb
            If Not loadTextureSafe(tex, Application.StartupPath & "\Default\Unlimit.bmp") Then Return False
            .SetTexture(tex)
            .SetTextureCoordinates(0, 0, 1)
            .SetTextureCoordinates(1, 0, 0)
            .SetTextureCoordinates(2, 1, 0)
            .SetTextureCoordinates(3, 1, 1)
        End With
        ' The unlimited sign is this builder itself, not a clone, so mb is replaced right after
        ' before any further edits.
        mbUnlimit = mb
        mbUnlimit.SetPerspective()
        mb = m_rm.CreateMeshBuilder
        With mb
            ' A dark post 0.06 wide runs from y −0.3 up to 1.52, where the plate starts, and is
            ' merged into all four sign meshes.
            .AddVertex(-0.03, -0.3, -0.3)
            .AddVertex(-0.03, 1.52, -0.3)
            .AddVertex(0.03, 1.52, -0.3)
            .AddVertex(0.03, -0.3, -0.3)
            AddFace(mb, 0, 1, 2, 3)
            .GenerateNormals()
            .SetColor(CreateColorArgb(32, 32, 32))
        End With
        For i = 0 To 2
            mbLimit(i).AddMeshBuilder(mb)
        Next
        mbUnlimit.AddMeshBuilder(mb)

        For i = 0 To 9
            mbLimitNum(i) = m_rm.CreateMeshBuilder

            With mbLimitNum(i)
                ' Each digit panel is 0.2 wide and fits inside the plate's height, at z −0.36,
                ' 0.06 from the plate's z of −0.3.
                .AddVertex(-0.1, 1.57, -0.36)
                .AddVertex(-0.1, 1.95, -0.36)
                .AddVertex(0.1, 1.95, -0.36)
                .AddVertex(0.1, 1.57, -0.36)
                AddFace(mbLimitNum(i), 0, 1, 2, 3)
                .GenerateNormals()

                If Not loadTextureSafe(tex, Application.StartupPath & "\Default\Limit" & CStr(i) & ".bmp") Then Return False
                .SetTexture(tex)
                .SetTextureCoordinates(0, 0, 1)
                .SetTextureCoordinates(1, 0, 0)
                .SetTextureCoordinates(2, 1, 0)
                .SetTextureCoordinates(3, 1, 1)
            End With
        Next

        mb = m_rm.CreateMeshBuilder
        With mb
            ' A diamond with corners 0.212 from its centre; each texture corner is mapped to one
            ' vertex.
            .AddVertex(-0.212, 0, 0)
            .AddVertex(0, 0.212, 0)
            .AddVertex(0.212, 0.0, 0)
            .AddVertex(0, -0.212, 0)
            AddFace(mb, 0, 1, 2, 3)
            .GenerateNormals()

            If Not loadTextureSafe(tex, Application.StartupPath & "\Default\Stop.bmp") Then Return False
            .SetTexture(tex)
            .SetTextureCoordinates(0, 0, 1)
            .SetTextureCoordinates(1, 0, 0)
            .SetTextureCoordinates(2, 1, 0)
            .SetTextureCoordinates(3, 1, 1)
            .SetPerspective()
        End With
        ' The shift is applied before the pole is added, so only the diamond moves, to y 0.9 and
        ' slightly in front of the pole.
        mb.Translate(0, 0.9F, -0.005)
        mbStop = mb
        mb = m_rm.CreateMeshBuilder
        With mb
            ' The pole runs from y −0.144 to 0.9, meeting the diamond's centre.
            .AddVertex(-0.015, -0.144, 0)
            .AddVertex(-0.015, 0.9, 0)
            .AddVertex(0.015, 0.9, 0)
            .AddVertex(0.015, -0.144, 0)
            AddFace(mb, 0, 1, 2, 3)
            .GenerateNormals()
            .SetColor(CreateColorArgb(32, 32, 32))
        End With
        mbStop.AddMeshBuilder(mb)
        Return True
    End Function

    Private Function createDefaultMesh() As Boolean
        Dim i As Integer

        For i = 0 To 4
            Dim filename As String = Application.StartupPath & "\Default\beacon" & CStr(i) & ".x"
            Try
                ' Beacon models fill slots 0 to 4; slot 5 becomes an empty mesh builder.
                loadX(filename, _mbBeacon(i))
            Catch ex As Exception
                MessageBox.Show(filename & vbCrLf & ex.Message, "Load Default Beacon", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        Next
        _mbBeacon(5) = m_rm.CreateMeshBuilder
        For i = 0 To 3
            ' The pole files are numbered 1 to 4 but stored at indexes 0 to 3, in the first
            ' element of each poleMesh entry.
            Dim filename As String = Application.StartupPath & "\Default\pole" & CStr(i + 1) & ".x"
            Try
                loadX(filename, poleMesh(i)(0))
            Catch ex As Exception
                MessageBox.Show(filename & vbCrLf & ex.Message, "Load Default Pole", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        Next
        ' Each suffix names both a signal file and its glow file, loaded into the same slot; slot
        ' 6 gets only a repeat signal with no glow.
        Dim strSig() As String = New String() {"2g", "4yg", "2y", "3", "4yy", "5"}
        For i = 0 To 5
            m_sigOrigin(i) = New CSignalOrigin(m_rm)
            With m_sigOrigin(i)
                Dim filename As String = Application.StartupPath & "\default\signal" & strSig(i)
                Try
                    .LoadSignal(filename)
                Catch ex As Exception
                    MessageBox.Show(filename & vbCrLf & ex.Message, "Load Default Signal", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False

                End Try

                filename = Application.StartupPath & "\default\glow" & strSig(i)
                Try
                    .LoadGlow(filename)
                Catch ex As Exception
                    MessageBox.Show(filename & vbCrLf & ex.Message, "Load Default Signal", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False

                End Try

            End With
        Next
        m_sigOrigin(6) = New CSignalOrigin(m_rm)
        With m_sigOrigin(6)
            Dim filename As String = Application.StartupPath & "\default\repeat"
            Try
                .LoadSignal(filename)
            Catch ex As Exception
                MessageBox.Show(filename & vbCrLf & ex.Message, "Load Default Signal", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End With
        For i = 0 To 1
            ' The roof meshes start as empty builders.
            roofMesh(i)(0) = m_rm.CreateMeshBuilder
            centerRoofMesh(i)(0) = m_rm.CreateMeshBuilder
        Next

        Return True
    End Function

#End Region

    Private Sub ctrlHandle()
        ' Value 2 reads the serial port and 1 reads DirectInput; any other value leaves _mascon as
        ' it was.
        Select Case m_Option.Controller
            Case 2 ' Serial port
                inputComm()
            Case 1 ' Direct Input
                joySettings.UpdateNotches(_mascon)
        End Select
        With _indicator
            .Power = _mascon.Power
            .Brake = _mascon.Brake
            .Reverser = _mascon.Reverser
        End With


        ' Constant speed is cancelled when commanded power is zero or less or the reverser is
        ' neutral, and this runs before constantSpeed.
        If (_mascon.ComPower <= 0) Or (_mascon.ComReverser = 0) Then
            blnConstant = False
        End If

        If ButtonC Then constantSpeed()

        If _mascon.ComBrake = 1 And Spec.CnsBrake Then
            If Not blnCnsBrake Then
                blnCnsBrake = True
                ' The speed is captured once, when braking enters notch 1; CInt rounds it, so 47.8
                ' becomes 48, and the value holds until the brake leaves notch 1 or the spec
                ' disallows it.
                CnsBrakeVlc = CInt(_vehicleState.Speed)
            End If
        Else
            blnCnsBrake = False
        End If

    End Sub



#End Region

End Class
