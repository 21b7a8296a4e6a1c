''' <summary>
''' Holds a single Employee text value and has no other behaviour.
''' </summary>
Public Class Example

    Public Property Employee As String

End Class
