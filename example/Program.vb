Module Program
    ' Lee un mensaje de texto en un registro nuevo, muestra sus campos y lo vuelve a escribir.
    Function Main(ByVal Args() As String) As Integer
        Dim Conversor As New cTAPISOTXTNad
        Dim Registro As DataRow = Nothing
        Dim Columna As DataColumn
        If Not Conversor.TXTToRegistro(File.ReadAllText(Args(0)), Registro) Then
            Console.WriteLine("No se pudo leer el texto de " & Args(0))
            Return 1
        End If
        For Each Columna In Registro.Table.Columns
            If Not Registro.IsNull(Columna) Then
                Console.WriteLine(Columna.ColumnName & "=" & Registro.Item(Columna).ToString)
            End If
        Next
        Console.WriteLine()
        Console.Write(Conversor.RegistroToTXT(Registro))
        Return 0
    End Function
End Module
