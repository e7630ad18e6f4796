''' <summary>
''' The mode that ctlColorBlend.cbMode holds.
''' </summary>
Public Enum ColorBlendInterpolationMode
    Linear
End Enum
