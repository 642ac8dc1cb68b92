''' <summary>
''' Declares the public MYOBAddress class; this block declares no members itself.
''' </summary>
Public Class MYOBAddress
End Class
