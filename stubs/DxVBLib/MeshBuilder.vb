' Stand-in for DirectX 7 for Visual Basic (DxVBLib): keeps state, draws nothing.
' A mesh builder keeps vertices (with texture coordinates), normals and faces; faces keep
' vertex and normal indices, colour and texture. LoadFromFile reads no geometry.
Imports System.IO

Namespace DxVBLib

    ''' <summary>
    ''' Keeps the vertex and texture-coordinate lists in step, index by index, beside normal and
    ''' face lists whose faces hold indices into them; Append copies another builder's lists and
    ''' shifts the copied faces' indices by the counts held before, and AddMeshBuilder, AddFrame and
    ''' CloneObject all go through it.
    ''' </summary>
    Public Class Direct3DRMMeshBuilder3
        Inherits Direct3DRMVisual

        Private _vertices As New List(Of D3DVECTOR)
        Private _uv As New List(Of Single())
        Private _normals As New List(Of D3DVECTOR)
        Private _faces As New List(Of Direct3DRMFace2)
        Private _color As Integer = -1
        Private _texture As Direct3DRMTexture3
        Private _material As Direct3DRMMaterial2
        Private _perspective As CONST_DBOOLFLAGS

        Private Shared Function Vec(ByVal x As Single, ByVal y As Single, ByVal z As Single) As D3DVECTOR
            Dim v As D3DVECTOR
            v.x = x
            v.y = y
            v.z = z
            Return v
        End Function

        Public Function AddVertex(ByVal x As Single, ByVal y As Single, ByVal z As Single) As Integer
            _vertices.Add(Vec(x, y, z))
            _uv.Add(New Single() {0, 0})
            Return _vertices.Count - 1
        End Function

        Public Function AddNormal(ByVal x As Single, ByVal y As Single, ByVal z As Single) As Integer
            _normals.Add(Vec(x, y, z))
            Return _normals.Count - 1
        End Function

        Public Function CreateFace() As Direct3DRMFace2
            Dim f As New Direct3DRMFace2
            f.Color = _color
            _faces.Add(f)
            Return f
        End Function

        Public Function GetFaceCount() As Integer
            Return _faces.Count
        End Function

        Public Function GetFace(ByVal index As Integer) As Direct3DRMFace2
            Return _faces(index)
        End Function

        Public Function GetVertexCount() As Integer
            Return _vertices.Count
        End Function

        Public Sub GetVertex(ByVal index As Integer, ByRef v As D3DVECTOR)
            v = _vertices(index)
        End Sub

        Public Sub SetVertex(ByVal index As Integer, ByVal x As Single, ByVal y As Single, ByVal z As Single)
            _vertices(index) = Vec(x, y, z)
        End Sub

        ' One normal a vertex: the mean of the plane normals of the faces that use it.
        Public Sub GenerateNormals(Optional ByVal angle As Single = 0, Optional ByVal flags As CONST_D3DRMGENERATENORMALSFLAGS = 0)
            ' The angle and flags are ignored, so a vertex shared by faces meeting at any angle
            ' gets one averaged normal, whereas DirectX treats the angle as a crease limit and
            ' keeps separate normals across sharper edges.
            Dim sum(_vertices.Count - 1)() As Double
            For i As Integer = 0 To sum.Length - 1
                sum(i) = New Double(2) {}
            Next
            For Each f As Direct3DRMFace2 In _faces
                If f.Vertices.Count < 3 Then Continue For
                Dim a As D3DVECTOR = _vertices(f.Vertices(0)), b As D3DVECTOR = _vertices(f.Vertices(1)), c As D3DVECTOR = _vertices(f.Vertices(2))
                Dim n() As Double = Mat.Normalize(Mat.Cross(New Double() {b.x - a.x, b.y - a.y, b.z - a.z}, New Double() {c.x - a.x, c.y - a.y, c.z - a.z}))
                For Each vi As Integer In f.Vertices
                    For k As Integer = 0 To 2
                        sum(vi)(k) += n(k)
                    Next
                Next
            Next
            _normals.Clear()
            For i As Integer = 0 To sum.Length - 1
                Dim n() As Double = Mat.Normalize(sum(i))
                _normals.Add(Vec(CSng(n(0)), CSng(n(1)), CSng(n(2))))
            Next
            For Each f As Direct3DRMFace2 In _faces
                f.Normals.Clear()
                f.Normals.AddRange(f.Vertices)
            Next
        End Sub

        Public Sub SetPerspective(Optional ByVal perspective As CONST_DBOOLFLAGS = CONST_DBOOLFLAGS.D_TRUE)
            _perspective = perspective
        End Sub

        Public Sub SetColor(ByVal color As Integer)
            _color = color
            For Each f As Direct3DRMFace2 In _faces
                f.Color = color
            Next
        End Sub

        Public Sub SetTexture(ByVal tex As Direct3DRMTexture3)
            _texture = tex
            For Each f As Direct3DRMFace2 In _faces
                f.Texture = tex
            Next
        End Sub

        Public Sub SetTextureCoordinates(ByVal index As Integer, ByVal u As Single, ByVal v As Single)
            _uv(index) = New Single() {u, v}
        End Sub

        Public Sub SetMaterial(ByVal mat As Direct3DRMMaterial2)
            _material = mat
            For Each f As Direct3DRMFace2 In _faces
                f.Material = mat
            Next
        End Sub

        Public Sub Translate(ByVal tx As Single, ByVal ty As Single, ByVal tz As Single)
            For i As Integer = 0 To _vertices.Count - 1
                Dim v As D3DVECTOR = _vertices(i)
                _vertices(i) = Vec(v.x + tx, v.y + ty, v.z + tz)
            Next
        End Sub

        Public Sub AddMeshBuilder(ByVal mb As Direct3DRMMeshBuilder3, Optional ByVal flags As Integer = 0)
            Append(mb, Nothing)
        End Sub

        ' Adds the meshes of the frame and of all frames under it, placed as they are seen from it.
        Public Sub AddFrame(ByVal f As Direct3DRMFrame3)
            AddFrameTree(f, Mat.Identity())
        End Sub

        Private Sub AddFrameTree(ByVal f As Direct3DRMFrame3, ByVal m As Double(,))
            For Each v As Direct3DRMVisual In f.Visuals
                If TypeOf v Is Direct3DRMMeshBuilder3 Then Append(DirectCast(v, Direct3DRMMeshBuilder3), m)
            Next
            For Each c As Direct3DRMFrame3 In f.Children
                AddFrameTree(c, Mat.Mul(c.Local, m))
            Next
        End Sub

        ' Appends the other builder's geometry, moved by m when m is given.
        Private Sub Append(ByVal mb As Direct3DRMMeshBuilder3, ByVal m As Double(,))
            Dim v0 As Integer = _vertices.Count, n0 As Integer = _normals.Count
            For i As Integer = 0 To mb._vertices.Count - 1
                Dim v As D3DVECTOR = mb._vertices(i)
                If m IsNot Nothing Then
                    Dim p() As Double = Mat.Point(New Double() {v.x, v.y, v.z}, m)
                    v = Vec(CSng(p(0)), CSng(p(1)), CSng(p(2)))
                End If
                _vertices.Add(v)
                _uv.Add(CType(mb._uv(i).Clone(), Single()))
            Next
            For Each n As D3DVECTOR In mb._normals
                If m IsNot Nothing Then
                    Dim d() As Double = Mat.Normalize(Mat.Direction(New Double() {n.x, n.y, n.z}, m))
                    n = Vec(CSng(d(0)), CSng(d(1)), CSng(d(2)))
                End If
                _normals.Add(n)
            Next
            For Each f As Direct3DRMFace2 In mb._faces
                _faces.Add(f.Copy(v0, n0))
            Next
        End Sub

        ' An independent copy; textures and materials are shared, as they are objects of their own.
        Public Function CloneObject() As Object
            Dim c As New Direct3DRMMeshBuilder3
            c.Append(Me, Nothing)
            c._color = _color
            c._texture = _texture
            c._material = _material
            c._perspective = _perspective
            Return c
        End Function

        Public Sub LoadFromFile(ByVal filename As String, ByVal id As Object, ByVal flags As CONST_D3DRMLOADFLAGS, ByVal callback As Object, ByVal userArg As Object)
            ' The id, flags, callback and user argument are ignored, and an existing file leaves
            ' the builder as it was, whereas DirectX would add the file's mesh.
            If Not File.Exists(filename) Then Throw Fail(D3DRMERR_FILENOTFOUND, "File not found: " & filename)
        End Sub

        Public Sub Empty(Optional ByVal flags As Integer = 0)
            _vertices.Clear()
            _uv.Clear()
            _normals.Clear()
            _faces.Clear()
        End Sub
    End Class

    Public Class Direct3DRMFace2
        Friend ReadOnly Vertices As New List(Of Integer)
        Friend ReadOnly Normals As New List(Of Integer)
        Friend Color As Integer
        Friend Texture As Direct3DRMTexture3
        Friend Material As Direct3DRMMaterial2

        Public Sub AddVertexAndNormalIndexed(ByVal vertex As Integer, ByVal normal As Integer)
            Vertices.Add(vertex)
            Normals.Add(normal)
        End Sub

        ' Untextured faces give Nothing.
        Public Function GetTexture() As Direct3DRMTexture3
            Return Texture
        End Function

        Friend Function Copy(ByVal vertexOffset As Integer, ByVal normalOffset As Integer) As Direct3DRMFace2
            Dim f As New Direct3DRMFace2
            For i As Integer = 0 To Vertices.Count - 1
                f.AddVertexAndNormalIndexed(Vertices(i) + vertexOffset, Normals(i) + normalOffset)
            Next
            f.Color = Color
            f.Texture = Texture
            f.Material = Material
            Return f
        End Function
    End Class

End Namespace
