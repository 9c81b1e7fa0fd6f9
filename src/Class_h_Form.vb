''' <summary>
''' Empty class with no members, fields or behaviour of its own.
''' </summary>
Public Class Class_h_Form

End Class
