''' <summary>
''' Declares a public class with no members, carrying no state or behavior.
''' </summary>
Public Class h_datum

End Class
