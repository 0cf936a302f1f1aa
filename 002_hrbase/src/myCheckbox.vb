''' <summary>
''' A CheckBox subclass that adds nothing to the base control.
''' </summary>
Public Class myCheckBox
    Inherits CheckBox

    Public Sub New()

    End Sub
End Class
