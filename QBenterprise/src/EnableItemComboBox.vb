''' <summary>
''' Subclasses ComboBox; this declaration adds no members or overrides of its own.
''' </summary>
Public Class EnableItemComboBox
    Inherits ComboBox
End Class
