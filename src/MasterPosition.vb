''' <summary>
''' Pairs a binary log file name with a position in that file, both kept as text.
''' </summary>
Public Class MasterPosition
    Public Property File As String
    Public Property Position As String
End Class
