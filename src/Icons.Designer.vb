Namespace My.Resources
    ''' <summary>
    ''' Stands for Icons.resx, embedded as PrireMex.Icons: its images ico_0 to ico_13 are the
    ''' custom icons from Sorriso (1024) to Teschio (1037).
    ''' </summary>
    Friend Class Icons
    End Class
End Namespace
