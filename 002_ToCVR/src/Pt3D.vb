''' <summary>
''' Groups three single-precision coordinates as public fields, changeable through any shared
''' reference.
''' </summary>
Public Class Pt3D
    Public X As Single
    Public Y As Single
    Public Z As Single
End Class
