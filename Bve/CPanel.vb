' Reads a cab panel definition file and builds the panel and its gauges as textured rectangles in
' Direct3D retained mode frames. SetD3drm must run before LoadFromFile, because loading creates
' frames and textures through the stored Direct3DRM3 object. LoadFromFile reads the file section
' by section and builds each section's meshes when the next section starts or the file ends. Each
' gauge is bound to one of the value arrays below. The Set methods then write into those arrays,
' and Refresh makes every gauge read its array again. ZoominTimetable and ReturnOld move the
' inherited target shift to the timetable's view point and back.
Imports System.Drawing
Imports DxVBLib
Imports System.IO

Public Class CPanel
    Inherits CCabView
    Implements IDisposable
    Public Const CALCCOUNT As Integer = 60

    Private m_path As String
    ''' <summary>
    ''' The view shift that ReturnOld restores. createMeshBuilder sets it to the home shift, and
    ''' ZoominTimetable overwrites it with the current target just before zooming.
    ''' </summary>
    Private oldShift As D3DVECTOR
    ''' <summary>
    ''' Stops a second ZoominTimetable from overwriting oldShift with the timetable view, and stops
    ''' ReturnOld from running when no zoom is active.
    ''' </summary>
    Private zoomedin As Boolean = False

    Private d3drm As Direct3DRM3
    Private sceneFrame As Direct3DRMFrame3

    Private panelFrame As Direct3DRMFrame3
    Private prevFrame As FrameOperator
    Private dayMeshBuilder As Direct3DRMMeshBuilder3
    Private nightMeshBuilder As Direct3DRMMeshBuilder3
    Private dayTexture As Direct3DRMTexture3
    Private nightTexture As Direct3DRMTexture3

    Private m_Scale As Single
    ''' <summary>
    ''' Scroll limits in image pixels, taken from the left/top/right/bottom keys. createMeshBuilder
    ''' converts them into the inherited m_limit in world units.
    ''' </summary>
    Private m_limitP As SD3dRect
    ''' <summary>
    ''' Pixel size of the daytime image. It stays 1 by 1 when no daytime image loads, because
    ''' LoadImageNight never changes it.
    ''' </summary>
    Private m_size As Point
    Private m_sizeF As PointF
    Private m_center As Point
    Private m_origin As Point
    ''' <summary>
    ''' An ARGB value of 0 means no transparent colour. setTransparents returns early for it, and it
    ''' is also the value LoadFromFile resets this field to.
    ''' </summary>
    Private m_TrColor As Color
    Private m_col As Color

    Private m_Gauges As GaugeCollection
    Private _timetable As Timetable

    Public ReadOnly Property Preview() As FrameOperator
        Get
            Return prevFrame
        End Get
    End Property
    Public ReadOnly Property Environment() As CEnvironment
        Get
            Return _envi
        End Get
    End Property
    Public ReadOnly Property Timetable() As Timetable
        Get
            Return Me._timetable
        End Get
    End Property


    ''' <summary>
    ''' Each value a gauge can show is kept in an array, even a single value. getSubject hands the
    ''' array object itself to a gauge as its Subject, and the setters overwrite elements in place,
    ''' so the gauge keeps reading the same object.
    ''' </summary>
    Private m_kmph(0) As Single
    ''' <summary>
    ''' Digits of the speed: ones, tens, hundreds. A value of 10 marks a leading zero that should be
    ''' blank.
    ''' </summary>
    Private m_kmphd(2) As Integer

    Private m_bc(0) As Single
    Private m_bcd(2) As Integer
    Private m_mr(0) As Single
    Private m_mrd(2) As Integer
    Private m_sap(0) As Single
    Private m_bp(0) As Single
    Private m_er(0) As Single

    Private m_hour(0) As Single
    Private m_min(0) As Single
    Private m_sec(0) As Integer

    Private m_door(0) As Boolean
    ''' <summary>
    ''' No array is allocated here. If LeftDoors has not been set before LoadFromFile, a "doorl"
    ''' subject resolves to Nothing and is reported as a syntax error. A later assignment replaces
    ''' this field, but gauges already bound keep the old array.
    ''' </summary>
    Private m_doorLeft() As Boolean
    Private m_doorRight() As Boolean

    ''' <summary>
    ''' Fixed subject "true", for lamps that are always lit.
    ''' </summary>
    Private m_true() As Boolean = New Boolean() {True}

    Private m_power(0) As Integer
    Private m_brake(0) As Integer
    ''' <summary>
    ''' SetAts copies into this 255-element array in place, so a longer source array makes CopyTo
    ''' throw.
    ''' </summary>
    Private m_ats(254) As Integer
    Private constSpeed(0) As Boolean

    Public Sub SetSpeed(ByVal Value As Single)
        m_kmph(0) = Value
        ' Int floors before CInt, so 57.8 becomes 57. That gives digits 7, 5, 0, and the hundreds
        ' digit becomes 10 (blank). For 7.2 the tens digit is also blanked to 10. For 105 the
        ' digits are 5, 0, 1, and the middle zero stays because the hundreds digit is shown.
        Dim a As Integer = CInt(Int(Value))
        m_kmphd(0) = a Mod 10
        m_kmphd(1) = a \ 10 Mod 10
        m_kmphd(2) = a \ 100 Mod 10
        If m_kmphd(2) = 0 Then
            m_kmphd(2) = 10
        End If
        If m_kmphd(1) = 0 And m_kmphd(2) = 10 Then
            m_kmphd(1) = 10
        End If
    End Sub
    Public Sub SetPressure(ByVal bc As Single, ByVal mr As Single, _
                ByVal sap As Single, ByVal bp As Single, ByVal er As Single)
        m_bc(0) = bc
        ' Only the tens and hundreds digits are filled, with no blanking, and element 0 is never
        ' written. For example, bc 435.6 gives 3 and 4.
        Dim b As Integer = CInt(Int(bc))
        m_bcd(1) = b \ 10 Mod 10
        m_bcd(2) = b \ 100 Mod 10
        m_mr(0) = mr
        b = CInt(Int(mr))
        m_mrd(1) = b \ 10 Mod 10
        m_mrd(2) = b \ 100 Mod 10
        m_sap(0) = sap
        m_bp(0) = bp
        m_er(0) = er
    End Sub
    Public Sub SetTime(ByVal Value As Integer)
        ' Integer division turns milliseconds into whole seconds. Minutes and hours are then
        ' running totals with fractions, not wrapped. For example, 3,723,000 gives 3723 seconds,
        ' 62.05 minutes and about 1.034 hours.
        m_sec(0) = Value \ 1000
        m_min(0) = m_sec(0) / 60
        m_hour(0) = m_min(0) / 60
    End Sub

    Public Property LeftDoors() As Boolean()
        Get
            Return Me.m_doorLeft
        End Get
        Set(ByVal Value As Boolean())
            Me.m_doorLeft = Value
        End Set
    End Property
    Public Property RightDoors() As Boolean()
        Get
            Return Me.m_doorRight
        End Get
        Set(ByVal Value As Boolean())
            Me.m_doorRight = Value
        End Set
    End Property
    Public Sub SetPilotlamp(ByVal value As Boolean)
        m_door(0) = value
    End Sub
    Public Sub SetPower(ByVal value As Integer)
        m_power(0) = value
    End Sub
    Public Sub SetBrake(ByVal value As Integer)
        m_brake(0) = value
    End Sub
    Public Sub SetAts(ByVal value() As Integer)
        value.CopyTo(m_ats, 0)
    End Sub
    Public Sub SetConstSpeed(ByVal value As Boolean)
        constSpeed(0) = value
    End Sub

    ''' <summary>
    ''' Errors are collected rather than thrown. An unopenable file or a bad header returns at once.
    ''' After that, each bad line adds one entry and parsing goes on with the next line.
    ''' </summary>
    Public Function LoadFromFile(ByVal filename As String) As BveExceptionCollection

        Dim result As New BveExceptionCollection
        ' Ends with a backslash so image names from the file can be appended directly.
        m_path = System.IO.Path.GetDirectoryName(filename) + "\"

        Dim File As StreamReader
        Try
            File = IO.File.OpenText(filename)
        Catch e As Exception
            result.Add(New BveException(String.Empty, 0, String.Format("{0}: {1}", e.Message, filename)))
            Return result
        End Try

        Dim Statement As String = Parse.Parse.InStatment(If(File.ReadLine, "")).ToLower

        Dim Keyword As String = Nothing
        Dim Value As String = Nothing
        Parse.Parse.SplitStatment(Statement, Keyword, Value, " ")
        ' The first line, lowercased, must split into "version" and "1.0". Otherwise nothing is
        ' built.
        If Value <> "1.0" OrElse Keyword <> "version" Then
            result.Add(New BveException(filename, 1, "Format is not supported"))
            File.Close()
            Return result
        End If

        ' Resets panel settings and creates a new timetable, gauge list and frames on every load.
        ' The timetable is always the first gauge.
        m_Scale = 1
        m_size = New Point(1, 1)
        m_sizeF = New PointF(1, 1)
        m_center = New Point(0, 0)
        m_origin = New Point(0, 0)
        m_TrColor = Color.FromArgb(0)
        m_col = Color.White
        _timetable = New Timetable(Me)
        m_Gauges = New GaugeCollection
        m_Gauges.Add(Me._timetable)
        panelFrame = d3drm.CreateFrame(sceneFrame)
        prevFrame = New FrameOperator(d3drm.CreateFrame(sceneFrame))
        ' The preview frame sits at z 1 in the scene frame.
        prevFrame.Frame.SetPosition(sceneFrame, 0, 0, 1)

        Dim num As Integer = 2
        Dim turn As Boolean
        Dim mode As Integer = Nothing
        Dim value2 As String = Nothing
        Dim cur As CPanelControl = Nothing
        ' A section ends at the next line starting with "[" or at end of file. Before the new
        ' header is handled, the finished section is built: [this] builds the panel meshes, and a
        ' gauge section builds that gauge's mesh.
        Do
            Statement = File.ReadLine
            If Statement Is Nothing Then
                turn = True
            Else
                Statement = Parse.Parse.InStatment(Statement)
                If Strings.Left(Statement, 1) = "[" Then
                    turn = True
                End If
            End If
            If turn Then
                If mode = 1 Then
                    createMeshBuilder()
                ElseIf cur IsNot Nothing Then
                    cur.CreateMeshBuilder()
                End If
            End If
            ' Leaves only after the last section has been built above.
            If Statement Is Nothing Then Exit Do

            ' A header clears mode. Keys in any section other than [this] are then applied to cur.
            If turn Then
                turn = False
                mode = 0
                Select Case Statement.ToLower
                    Case "[this]"
                        mode = 1
                    Case "[needle]"
                        cur = New CNeedle(Me)
                        m_Gauges.Add(cur)
                    Case "[pilotlamp]"
                        cur = New CLamp(Me)
                        m_Gauges.Add(cur)
                    Case "[digitalnumber]"
                        cur = New CDigitalNumber(Me)
                        m_Gauges.Add(cur)
                    Case "[digitalgauge]"
                        cur = New CDigiGauge(Me)
                        m_Gauges.Add(cur)
                    Case "[timetable]"
                        cur = Me._timetable
                        mode = 2
                    Case Else
                        result.Add(New BveException(filename, num, "Syntax error: " + Statement))
                End Select
            Else
                ' Any conversion or cast failure in this line becomes an error for this line
                ' number only.
                Try
                    If Statement.Length <> 0 Then
                        Parse.Parse.SplitStatment(Statement, Keyword, Value)
                        If mode = 1 Then
                            Select Case Keyword
                                Case "resolution"
                                    ' A non-numeric value throws, and its message is added to
                                    ' result.
                                    m_Scale = CSng(Value)
                                Case "left"
                                    m_limitP.Left = CSng(Value)
                                Case "top"
                                    m_limitP.Top = CSng(Value)
                                Case "right"
                                    m_limitP.Right = CSng(Value)
                                Case "bottom"
                                    m_limitP.Bottom = CSng(Value)
                                Case "daytimeimage"
                                    If Not LoadImageDay(Value) Then
                                        result.Add(New BveException(filename, num, String.Format("{0}: {1}", New IO.FileNotFoundException().Message, Value)))
                                    End If
                                Case "nighttimeimage"
                                    If Not LoadImageNight(Value) Then
                                        result.Add(New BveException(filename, num, String.Format("{0}: {1}", New IO.FileNotFoundException().Message, Value)))
                                    End If
                                Case "color"
                                    m_col = Parse.Parse.ToColor(Value)
                                Case "transparentcolor"
                                    m_TrColor = Parse.Parse.ToColor(Value)
                                Case "center"
                                    m_center = Parse.Parse.ToPoint(Value)
                                Case "origin"
                                    m_origin = Parse.Parse.ToPoint(Value)
                                Case Else
                                    result.Add(New BveException(filename, num, "Syntax error: " + Keyword))
                            End Select
                        Else
                            With cur
                                Select Case Keyword
                                    Case "subject"
                                        ' Splits a subject such as "ats12" into the name "ats" and
                                        ' index 12, then binds the gauge to the shared array of
                                        ' that name.
                                        Me.divIndex(Value, value2, .SubjectIndex)
                                        .Subject = Me.getSubject(value2)
                                        If .Subject Is Nothing Then
                                            result.Add(New BveException(filename, num, "Syntax error: " + Value))
                                        End If
                                    Case "location"
                                        .SetPos(Parse.Parse.ToPoint(Value))
                                    Case "daytimeimage"
                                        If Not .LoadImageDay(Value) Then
                                            result.Add(New BveException(filename, num, String.Format("{0}: {1}", New IO.FileNotFoundException().Message, Value)))
                                        End If
                                    Case "nighttimeimage"
                                        If Not .LoadNightImage(Value) Then
                                            result.Add(New BveException(filename, num, String.Format("{0}: {1}", New IO.FileNotFoundException().Message, Value)))
                                        End If
                                    Case "transparentcolor"
                                        .TransparentColor = Parse.Parse.ToColor(Value)
                                    Case "layer"
                                        ' Layer 0 gives Z 1, layer 8 gives 0.5, and layer 16 or
                                        ' higher gives 0. The panel's day image sits at 0.96875,
                                        ' between layers 0 and 1.
                                        .Z = CSng(1 - Math.Min(CInt(Value), 16) / 16)
                                    Case "color"
                                        .Color = Parse.Parse.ToColor(Value)

                                    Case "radius"
                                        cur.SetRadius(Value)
                                    Case "initialangle"
                                        ' The file gives angles in degrees. They are stored in
                                        ' radians.
                                        cur.InitialAngle = CDbl(Value) * McD3dLib.DEG2RAD
                                    Case "lastangle"
                                        cur.LastAngle = CDbl(Value) * McD3dLib.DEG2RAD
                                    Case "minimum"
                                        cur.Min = Value
                                    Case "maximum"
                                        cur.Max = Value
                                    Case "naturalfreq"
                                        ' Using this key in a section of another gauge type makes
                                        ' CType throw, and its message is added to result.
                                        CType(cur, CNeedle).Omega = CSng(Value)
                                    Case "dampingratio"
                                        CType(cur, CNeedle).Zeta = CSng(Value)
                                    Case "origin"
                                        CType(cur, CNeedle).SetOrigin(Parse.Parse.ToPoint(Value))

                                    Case "step"
                                        CType(cur, CDigiGauge).StepA = CSng(Value)

                                    Case "interval"
                                        CType(cur, CDigitalNumber).Interval = CInt(Value)

                                    Case "width"
                                        CType(cur, Timetable).SetWidth(CInt(Value))
                                    Case "height"
                                        CType(cur, Timetable).SetHeight(CInt(Value))
                                    Case Else
                                        result.Add(New BveException(filename, num, "Syntax error: " + Keyword))
                                End Select
                            End With
                        End If
                    End If
                Catch ex As Exception
                    result.Add(New BveException(filename, num, ex.Message))
                End Try
            End If
            num += 1
        Loop
        File.Close()
        Me._timetable.CreateMeshBuilder()

        Return result
    End Function
    ''' <summary>
    ''' Finds the earliest position of any digit 0 to 9. Everything before it is the name, and Val
    ''' of the rest is the index. With "ats12", the digit 1 is found at 4, so the name is "ats" and
    ''' the index is 12. A string with no digit keeps l at length + 1, so the whole string is the
    ''' name.
    ''' </summary>
    Private Sub divIndex(ByVal statment As String, ByRef name As String, ByRef index As Integer)
        Dim j, l As Integer
        l = statment.Length + 1
        For j = 0 To 9
            Dim i As Integer = InStr(statment, CStr(j))
            ' InStr returns 0 when the digit is absent. And with a Boolean of -1 keeps a nonzero
            ' i, so only found positions earlier than l count.
            If i And (i < l) Then l = i
        Next
        name = Strings.Left(statment, l - 1)
        index = CInt(Val(Mid(statment, l)))
    End Sub
    Private Sub setTransparents()
        If m_TrColor.ToArgb = 0 Then Return
        setTransparent(dayTexture)
        setTransparent(nightTexture)
    End Sub
    Private Sub setTransparent(ByVal tx As Direct3DRMTexture3)
        If tx Is Nothing Then Return
        With tx
            .SetDecalTransparentColor(McD3dLib.CreateColorArgb(m_TrColor))
            .SetDecalTransparency(CONST_DBOOLFLAGS.D_TRUE)
        End With
    End Sub
    ''' <summary>
    ''' The day mesh's alpha is scaled only when a night image exists, so the day image fades over
    ''' the night image. For example, 0.5 times alpha 255 is 127.5, which CInt rounds to 128. Every
    ''' gauge, the timetable included, gets the same value.
    ''' </summary>
    Public Sub SetBrightness(ByVal value As Single)
        If nightMeshBuilder IsNot Nothing Then
            dayMeshBuilder.SetColor(McD3dLib.CreateColorArgb(CInt(value * m_col.A), CInt(m_col.R), CInt(m_col.G), CInt(m_col.B)))
        End If
        Dim g As CPanelControl
        For Each g In m_Gauges
            g.SetBrightness(value)
        Next
    End Sub
    ''' <summary>
    ''' Call after the Set methods so each gauge reads its updated subject array.
    ''' </summary>
    Public Sub Refresh()
        Dim g As CPanelControl
        For Each g In m_Gauges
            g.SetValue()
        Next
    End Sub
    Public ReadOnly Property Path() As String
        Get
            Return m_path
        End Get
    End Property
    Public Property Scale() As Single
        Get
            Return m_Scale
        End Get
        Set(ByVal Value As Single)
            m_Scale = Value
        End Set
    End Property
    Public Property Gauge() As GaugeCollection
        Get
            Return m_Gauges
        End Get
        Set(ByVal Value As GaugeCollection)
            m_Gauges = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the smallest power of two that is at least v, starting from 8. For example, 100
    ''' gives 128, and anything up to 8 gives 8.
    ''' </summary>
    Private Function texsize(ByVal v As Integer) As Integer
        Dim r As Integer = 8
        While r < v
            r = r * 2
        End While
        Return r
    End Function
    Public Sub SetD3drm(ByVal value As Direct3DRM3, ByVal scene As Direct3DRMFrame3)
        d3drm = value
        Me.sceneFrame = scene
    End Sub
    Private Function LoadImageDay(ByVal filename As String) As Boolean
        Dim path As String = m_path + filename
        If Not File.Exists(path) Then Return False

        ' The bitmap is opened only to read its pixel size. It is disposed before the texture
        ' loads the same file.
        Dim b As Bitmap = CType(Image.FromFile(System.IO.Path.GetFullPath(path)), Bitmap)
        m_size.X = b.Width
        m_size.Y = b.Height
        b.Dispose()
        dayTexture = d3drm.LoadTexture(path)
        Return True
    End Function
    Private Function LoadImageNight(ByVal filename As String) As Boolean
        Dim path As String = m_path + filename
        If Not File.Exists(path) Then Return False

        nightTexture = d3drm.LoadTexture(path)
        Return True
    End Function
    ''' <summary>
    ''' Builds a quad with its top-left corner at rect.X and rect.Y, growing downward in y because
    ''' pixel rows go down while world y goes up. Vertex 0 maps to the image's top-left texel, and
    ''' face order 0, 1, 3, 2 goes around the quad's edge. The mesh builder passed in is replaced.
    ''' </summary>
    Private Sub createRect(ByRef mb As Direct3DRMMeshBuilder3, ByVal tx As Direct3DRMTexture3, _
                                ByVal z As Single, ByVal rect As RectangleF)
        mb = d3drm.CreateMeshBuilder
        With mb
            .AddVertex(rect.X, rect.Y, z)
            .AddVertex(rect.X + rect.Width, rect.Y, z)
            .AddVertex(rect.X, rect.Y - rect.Height, z)
            .AddVertex(rect.X + rect.Width, rect.Y - rect.Height, z)
            McD3dLib.AddFace(mb, New Integer() {0, 1, 3, 2})
            .GenerateNormals(0, CType(0, CONST_D3DRMGENERATENORMALSFLAGS))
            .SetColor(McD3dLib.CreateColorArgb(m_col))
            If tx IsNot Nothing Then
                .SetTexture(tx)
                .SetTextureCoordinates(0, 0, 0)
                .SetTextureCoordinates(1, 1, 0)
                .SetTextureCoordinates(2, 0, 1)
                .SetTextureCoordinates(3, 1, 1)
            End If
            .SetMaterial(d3drm.CreateMaterial(0))
        End With
    End Sub
    Private Sub createMeshBuilder()
        ' Converts pixels to world units. For example, a 1024-pixel-wide image with resolution
        ' 1024 is 1 unit wide.
        m_sizeF.X = m_size.X / m_Scale
        m_sizeF.Y = m_size.Y / m_Scale
        Dim rect As New System.Drawing.RectangleF(0, 0, m_sizeF.X, m_sizeF.Y)

        createRect(dayMeshBuilder, dayTexture, 0.96875F, rect)
        If nightTexture IsNot Nothing Then
            createRect(nightMeshBuilder, nightTexture, 1, rect)
        End If

        setTransparents()

        With panelFrame
            .AddVisual(CType(dayMeshBuilder, Direct3DRMVisual))
            If nightMeshBuilder IsNot Nothing Then
                .AddVisual(CType(nightMeshBuilder, Direct3DRMVisual))
            End If
            ' Shifting the frame by the origin maps the origin pixel to x 0, y 0. A pixel (px, py)
            ' ends up at ((px - ox) / scale, -(py - oy) / scale).
            .SetPosition(Nothing, (-m_origin.X) / m_Scale, m_origin.Y / m_Scale, 1)

        End With

        ' Applies the same mapping to the limits. For example, with origin x 512 and scale 1024, a
        ' left limit of 0 becomes -0.5.
        m_limit.Left = (m_limitP.Left - m_origin.X) / m_Scale
        m_limit.Right = (m_limitP.Right - m_origin.X) / m_Scale
        m_limit.Top = -(m_limitP.Top - m_origin.Y) / m_Scale
        m_limit.Bottom = -(m_limitP.Bottom - m_origin.Y) / m_Scale
        ' The zoom at which the inherited visible plane just fills the limit box on its tighter
        ' axis.
        zoomOutLimit = Math.Max(2 * visiblePlane.X / (m_limit.Right - m_limit.Left), 2 * visiblePlane.Y / (m_limit.Top - m_limit.Bottom))
        m_shiftHome.x = (m_center.X - m_origin.X) / m_Scale
        m_shiftHome.y = -(m_center.Y - m_origin.Y) / m_Scale

        ' The home zoom is never below 1, even when the limits would allow zooming out further.
        m_shiftHome.z = Math.Max(zoomOutLimit, 1.0!)
        oldShift = m_shiftHome
        ReturnHome()
    End Sub
    Public ReadOnly Property Frame() As Direct3DRMFrame3
        Get
            Return panelFrame
        End Get
    End Property
    Public ReadOnly Property Direct3DRM() As Direct3DRM3
        Get
            Return d3drm
        End Get
    End Property

    Public Sub New(ByVal envi As CEnvironment)
        MyBase.New(envi)
        m_true(0) = True
    End Sub
    ''' <summary>
    ''' Names are matched in lower case. An unknown name returns Nothing, which LoadFromFile reports
    ''' as a syntax error. "doorl" and "doorr" return whatever array the door properties hold at
    ''' that moment.
    ''' </summary>
    Private Function getSubject(ByVal subname As String) As Object
        subname = subname.ToLower
        Select Case subname
            Case "true" : Return m_true
            Case "kmph" : Return m_kmph
            Case "kmphd" : Return m_kmphd

            Case "bc" : Return m_bc
            Case "bcd" : Return m_bcd
            Case "sap" : Return m_sap
            Case "mr" : Return m_mr
            Case "mrd" : Return m_mrd
            Case "bp" : Return m_bp
            Case "er" : Return m_er

            Case "hour" : Return m_hour
            Case "min" : Return m_min
            Case "sec" : Return m_sec

            Case "door" : Return m_door
            Case "doorl" : Return m_doorLeft
            Case "doorr" : Return m_doorRight

            Case "power" : Return m_power
            Case "brake" : Return m_brake
            Case "ats" : Return m_ats
            Case "csc" : Return constSpeed

            Case Else : Return Nothing
        End Select
    End Function


    ''' <summary>
    ''' Gauges, the timetable included, are disposed through the list. The panel meshes are detached
    ''' from the panel frame. Fields are set to Nothing, so a second call skips them.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If prevFrame IsNot Nothing Then
            prevFrame.Dispose()
            prevFrame = Nothing
        End If
        If m_Gauges IsNot Nothing Then
            Dim g As CPanelControl
            For Each g In m_Gauges
                g.Dispose()
            Next
            m_Gauges = Nothing
        End If
        If panelFrame IsNot Nothing Then
            With panelFrame
                If dayMeshBuilder IsNot Nothing Then .DeleteVisual(CType(dayMeshBuilder, Direct3DRMVisual))
                If nightMeshBuilder IsNot Nothing Then .DeleteVisual(CType(nightMeshBuilder, Direct3DRMVisual))
            End With
            panelFrame = Nothing
        End If
        nightTexture = Nothing
        dayTexture = Nothing
        nightMeshBuilder = Nothing
        dayMeshBuilder = Nothing
    End Sub

    Public ReadOnly Property Origin() As Point
        Get
            Return m_origin
        End Get
    End Property
    ''' <summary>
    ''' Does nothing when already zoomed in or when the timetable's view point has a z of 0.
    ''' Otherwise it saves the current target so ReturnOld can go back to it.
    ''' </summary>
    Public Sub ZoominTimetable()
        If zoomedin Then Return
        If _timetable.ViewPoint.z = 0 Then Return
        oldShift = targetShift
        targetShift = _timetable.ViewPoint
        zoomedin = True
    End Sub
    Public Sub ReturnOld()
        If Not zoomedin Then Return
        targetShift = oldShift
        zoomedin = False
    End Sub
End Class
