''' <summary>
''' Base of the program's forms.
''' </summary>
Public Class BaseFormRad
    Inherits Form
End Class
