''' <summary>
''' Holds one gradient stop for ctlColorBlend: its position, its color, and whether rePoint moves
''' it.
''' </summary>
Friend Class cblPointer

    Public Sub New(pt As Single, c As Color, IsCurr As Boolean)
        Me.pPos = pt
        Me.pColor = c
        Me.pIsCurr = IsCurr
    End Sub

    Public Property pPos As Single
    Public Property pColor As Color
    Public Property pIsCurr As Boolean

End Class
