' Builds and transforms Direct3D Retained Mode mesh builders and packs colors. Face helpers give
' every vertex of a polygon one shared zero normal. Cube and Cylinder build on these: each first
' empties the builder, then adds vertices and faces, and calls GenerateNormals last so real
' normals are computed over the placeholder zeros. Rotate swaps the caller's builder for a new one
' holding a rotated copy. The color helpers scale 0–255 components to 0–1 and pack them through
' the DirectX 7 object held by CD3dForm.
Imports DxVBLib

Public Class McD3dLib
    Public Const PI2 As Double = 6.2831853071795862
    ''' <summary>
    ''' Multiply degrees by this to get radians, e.g. 90 * DEG2RAD ≈ 1.5708.
    ''' </summary>
    Public Const DEG2RAD As Single = PI2 / 360.0#

    ''' <summary>
    ''' Adds one polygon from existing vertex indices in the given order and returns the new face's
    ''' index, which is the face count minus one.
    ''' </summary>
    Public Shared Function AddFace(ByRef mb As Direct3DRMMeshBuilder3, ByVal ParamArray vt() As Integer)
        With mb
            Dim n As Integer
            n = .AddNormal(0.0F, 0.0F, 0.0F)
            Dim face As Direct3DRMFace2
            face = .CreateFace()
            With face
                Dim i As Integer
                For i = 0 To UBound(vt)
                    .AddVertexAndNormalIndexed(vt(i), n)
                Next
            End With
            AddFace = .GetFaceCount() - 1
        End With
    End Function
    ''' <summary>
    ''' Makes a double-sided polygon: the second face lists the vertices in reverse, so it faces the
    ''' other way. For example, vt = 0,1,2 gives faces 0,1,2 and 2,1,0. Each face gets its own zero
    ''' normal, and the returned index is that of the reversed face.
    ''' </summary>
    Public Shared Function AddFace2(ByRef mb As Direct3DRMMeshBuilder3, ByVal ParamArray vt() As Integer) As Integer
        Dim n As Integer = UBound(vt)
        With mb
            Dim i As Integer
            Dim nx As Integer
            Dim face As Direct3DRMFace2
            nx = .AddNormal(0.0F, 0.0F, 0.0F)
            face = .CreateFace()
            With face
                For i = 0 To n
                    .AddVertexAndNormalIndexed(vt(i), nx)
                Next
            End With

            nx = .AddNormal(0.0F, 0.0F, 0.0F)
            face = .CreateFace()
            With face
                For i = 0 To n
                    .AddVertexAndNormalIndexed(vt(n - i), nx)
                Next
            End With

            AddFace2 = .GetFaceCount() - 1
        End With
    End Function
    ''' <summary>
    ''' Box centered at the origin with half-extents r1, r2, r3. A zero r2 or r3 falls back to r1,
    ''' so Cube(mb, 1) gives a 2×2×2 cube.
    ''' </summary>
    Public Shared Sub Cube(ByRef mb As Direct3DRMMeshBuilder3, ByVal r1 As Single, Optional ByVal r2 As Single = 0, Optional ByVal r3 As Single = 0)
        With mb
            .Empty()
            If r2 = 0 Then r2 = r1
            If r3 = 0 Then r3 = r1
            ' Vertices 0–3 lie on z = -r3 and 4–7 on z = +r3; the six AddFace calls below depend
            ' on this numbering.
            .AddVertex(r1, r2, -r3)
            .AddVertex(r1, -r2, -r3)
            .AddVertex(-r1, -r2, -r3)
            .AddVertex(-r1, r2, -r3)
            .AddVertex(r1, r2, r3)
            .AddVertex(r1, -r2, r3)
            .AddVertex(-r1, -r2, r3)
            .AddVertex(-r1, r2, r3)
            AddFace(mb, 0, 1, 2, 3)
            AddFace(mb, 3, 2, 6, 7)
            AddFace(mb, 7, 6, 5, 4)
            AddFace(mb, 4, 5, 1, 0)
            AddFace(mb, 0, 3, 7, 4)
            AddFace(mb, 1, 5, 6, 2)

            .GenerateNormals(0, 0)
        End With
    End Sub
    ''' <summary>
    ''' Builds an n-sided tube with radius r1 at y = h/2 and r2 at y = -h/2. Even vertex indices
    ''' form the top ring and odd ones the bottom ring.
    ''' </summary>
    Public Shared Sub Cylinder(ByRef mb As Direct3DRMMeshBuilder3, ByVal n As Integer, ByVal r1 As Single, ByVal r2 As Single, ByVal h As Single)
        With mb
            .Empty()
            If r1 = 0 And r2 = 0 Then Exit Sub
            Dim c1, c2 As Single
            c1 = Math.Abs(r1)
            c2 = Math.Abs(r2)
            ' A zero radius becomes 0.00001, so a cone still gets a tiny ring instead of n
            ' identical points. Negative radii are used as their absolute value, but they suppress
            ' the cap further down.
            If c1 = 0 Then c1 = 0.00001
            If c2 = 0 Then c2 = 0.00001

            Dim i As Integer
            Dim cos As Single = 0
            Dim sin As Single = 0
            For i = 0 To n - 1
                cos = CSng(Math.Cos(i / n * PI2))
                sin = CSng(Math.Sin(i / n * PI2))
                .AddVertex(c1 * cos, h / 2, c1 * sin)
                ' One normal per vertex, so normal indices equal vertex indices, which the side
                ' faces rely on.
                .AddNormal(0, 0, 0)
                .AddVertex(c2 * cos, -h / 2, c2 * sin)
                .AddNormal(0, 0, 0)
            Next
            Dim j As Integer
            Dim vt() As Single
            Dim face As Direct3DRMFace2
            For i = 0 To n - 1
                ' Wraps the last segment back to the start. For example, with n = 4 and i = 3, j =
                ' 0 and the face uses vertices 7, 6, 0, 1.
                j = (i + 1) Mod n
                vt = New Single() {2 * i + 1, 2 * i, 2 * j, 2 * j + 1}
                face = .CreateFace()
                With face
                    Dim k As Integer
                    For k = 0 To 3
                        .AddVertexAndNormalIndexed(CType(vt(k), Integer), CType(vt(k), Integer))
                    Next
                End With
            Next
            ' The top cap is added only for a positive r1 and walks the ring backwards. The bottom
            ' cap walks forwards, so the two caps face opposite ways.
            If (r1 > 0) Then
                j = .AddNormal(0, 0, 0)
                face = .CreateFace()
                With face
                    For i = n - 1 To 0 Step -1
                        .AddVertexAndNormalIndexed(2 * i, j)
                    Next
                End With
            End If
            If (r2 > 0) Then
                j = .AddNormal(0, 0, 0)
                face = .CreateFace()
                With face
                    For i = 0 To n - 1
                        .AddVertexAndNormalIndexed(2 * i + 1, j)
                    Next
                End With
            End If
            .GenerateNormals(0, 0)
        End With
    End Sub
    ''' <summary>
    ''' Clones the mesh into child frame fr2, rotated by theta about the axis (ax, ay, az). mb is
    ''' then pointed at a new builder filled from the frame tree, leaving the original builder
    ''' unchanged. A theta of 0 returns with mb untouched.
    ''' </summary>
    Public Shared Sub Rotate(ByVal m_rm As Direct3DRM3, ByRef mb As Direct3DRMMeshBuilder3, ByVal ax As Single, ByVal ay As Single, ByVal az As Single, ByVal theta As Single)
        If theta = 0 Then Exit Sub
        Dim fr1 As Direct3DRMFrame3
        fr1 = m_rm.CreateFrame(Nothing)
        Dim fr2 As Direct3DRMFrame3
        fr2 = m_rm.CreateFrame(fr1)
        With fr2
            .AddVisual(CType(mb.CloneObject, Direct3DRMVisual))
            .AddRotation(CONST_D3DRMCOMBINETYPE.D3DRMCOMBINE_REPLACE, ax, ay, az, theta)
        End With
        mb = m_rm.CreateMeshBuilder()
        mb.AddFrame(fr1)
    End Sub

    ''' <summary>
    ''' Components are divided by 255, e.g. 255 → 1.0 and 128 → about 0.502.
    ''' </summary>
    Public Shared Function CreateColorArgb(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer) As Integer
        With CD3dForm.Dx7
            CreateColorArgb = .CreateColorRGB(CType(red / 255.0, Single), CType(green / 255.0, Single), CType(blue / 255.0, Single))
        End With
    End Function
    Public Shared Function CreateColorArgb(ByVal alpha As Integer, ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer) As Integer
        With CD3dForm.Dx7
            CreateColorArgb = .CreateColorRGBA(CType(red / 255.0, Single), CType(green / 255.0, Single), CType(blue / 255.0, Single), CType(alpha / 255.0, Single))
        End With
    End Function

    'Colorから独自形式にする------------------------------------------------------------------------
    Public Shared Function CreateColorArgb(ByVal col As Color) As Integer
        With CD3dForm.Dx7
            ' A zero alpha is not passed through; the RGB-only form is used instead.
            If col.A <> &H0 Then
                CreateColorArgb = .CreateColorRGBA(CType(col.R / 255.0, Single), CType(col.G / 255.0, Single), CType(col.B / 255.0, Single), CType(col.A / 255.0, Single))
            Else
                CreateColorArgb = .CreateColorRGB(CType(col.R / 255.0, Single), CType(col.G / 255.0, Single), CType(col.B / 255.0, Single))
            End If
        End With
    End Function
End Class
