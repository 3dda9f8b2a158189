' Keeps per-action key assignments for a form: a fixed list of action names gives each action an
' array index, and three integer arrays of that size hold the current, edited and default values.
' The constructor builds the name-to-index lookup and sizes the arrays. It then loads the defaults
' from a config file under the startup folder and calls LoadFromReg last, after every array
' exists.
Partial Public Class CKeyAssign
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnRight As System.Windows.Forms.Button
    Friend WithEvents btnLeft As System.Windows.Forms.Button
    Friend WithEvents btnZoomin As System.Windows.Forms.Button
    Friend WithEvents btnZoomout As System.Windows.Forms.Button
    Friend WithEvents btnCansel As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label

    Private components As System.ComponentModel.IContainer

    '---------------------------------------------------
    '   Variables
    '---------------------------------------------------
    Private _config() As Integer
    Private _input As New InputForm

    ''' <summary>
    ''' Each name's position is its index in all three arrays. The arrays are sized from this list,
    ''' so adding a name grows them all.
    ''' </summary>
    Private _keynames() As String = New String() {"p_p", "p_n", "p_h", "p_j", _
                                                 "b_r", "b_a", "b_e", "autoret", _
                                                 "s_p", "s_n", "s_s", "s_e", "s_j", _
                                                 "r_f", "r_n", "r_b", "r_j", _
                                                 "atp0", "atp1", "atp2", "atp3", "atp4", "atp5", "atp6", "atp7", "atp8", "atp9", "atp10", _
                                                 "atp11", "atp12", "atp13", "atp14", "atp15", _
                                                 "horn0", "horn1", "horn2", "constspd", "up", "down", "left", "right", "home", _
                                                 "zoomin", "zoomout", "looktable", "hidetable", "num"}
    ''' <summary>
    ''' Maps an action name, used as the Collection key, to its index. Collection.Add throws on a
    ''' duplicate key, so the names must stay unique.
    ''' </summary>
    Private _keyIndex As New Collection

    Private _configEdit() As Integer
    Private _default() As Integer
    Private _keyUBound As Integer

    '---------------------------------------------------
    '   Constructor
    '   It initializes all variables, sets array bounds, and loads
    '   the default and saved key assignments.
    '---------------------------------------------------
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        '//配列の初期化.
        '   Configure arrays
        _keyUBound = UBound(_keynames)
        For i As Integer = 0 To _keyUBound
            ' With 47 names, "p_p" maps to 0 and "num" maps to 46.
            _keyIndex.Add(i, _keynames(i))
        Next
        ' The ReDim upper bound is _keyUBound, which gives one element per name.
        ReDim _config(_keyUBound)
        ReDim _configEdit(_keyUBound)
        ReDim _default(_keyUBound)

        Dim str As String = Application.StartupPath & "\default\key assignments.cfg"
        ' A failed load only shows a message, so construction continues and LoadFromReg still
        ' runs.
        Try
            loadFromFile(str, _default)
        Catch exp As Exception
            MessageBox.Show(str & Chr(13) & Chr(10) & exp.Message, "Load Key Assignments", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        LoadFromReg()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
