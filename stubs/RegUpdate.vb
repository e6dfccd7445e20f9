' Stand-in for the client of the maker's licence server (RegUpdate). There is no licence server
' here: every query is refused, whatever it is asked.
Namespace RegUpdate.Registration
    Public NotInheritable Class Registration
        Public Shared Function TORTERIO_isregistered(productName As String, productId As String, majorVersion As String, buildDate As String,
                                                     flag1 As Boolean, flag2 As Boolean, key As String, flag3 As Boolean) As Boolean
            Return False
        End Function
    End Class
End Namespace
