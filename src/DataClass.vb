''' <summary>
''' Types shared by the dialogs.
''' </summary>
Public Class DataClass
    ''' <summary>
    ''' One column of the selected sheet table: its header name, whether it is used, and its format
    ''' ("String", "Numeric", "Date" or "" while unknown). The dialogs' grids show and edit it.
    ''' </summary>
    Public Class DataColumnDefinition
        Public Sub New(ByVal name As String, ByVal isUsed As Boolean, ByVal format As String)
            Me.Name = name
            Me.IsUsed = isUsed
            Me.Format = format
        End Sub
        Public Property Name As String
        Public Property IsUsed As Boolean
        Public Property Format As String
    End Class
End Class
