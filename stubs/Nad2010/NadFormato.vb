' Stand-in for the maker's Nad2010 library, which can't be had here. It holds only the three
' conversions that cTAPISOTXTNad calls: the text it is given as Short, Integer or Long, and 0 when
' the text is empty or not a number.
Public Class NadFormato
    Public Function CTShort(ByVal Valor As String) As Short
        Dim Rta As Short
        Short.TryParse(Valor, Rta)
        Return Rta
    End Function
    Public Function CTInt(ByVal Valor As String) As Integer
        Dim Rta As Integer
        Integer.TryParse(Valor, Rta)
        Return Rta
    End Function
    Public Function CTLng(ByVal Valor As String) As Long
        Dim Rta As Long
        Long.TryParse(Valor, Rta)
        Return Rta
    End Function
End Class
