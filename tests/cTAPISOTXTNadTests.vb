Public Class cTAPISOTXTNadTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own converter.
    ''' </summary>
    Private Conversor As New cTAPISOTXTNad

    <Fact>
    Public Sub CrearEstructuraDevuelveRegistroTAPuntoConSusValoresIniciales()
        Dim Registro As DataRow = Conversor.CrearEstructura()
        Assert.Equal("TAPunto", Registro.Table.TableName)
        Assert.Equal("N1", CStr(Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.CodRespuesta)))
        Assert.Equal("04", CStr(Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.TipoTerminal)))
        Assert.False(CBool(Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Aprobado)))
        ' Fields without a starting value, such as Operacion, stay null until they are set or
        ' read.
        Assert.True(Registro.IsNull(cTAPISOTXTNad.Ms.TAPunto.Cp.Operacion))
    End Sub

    <Fact>
    Public Sub RegistroToTXTEscribeCabeceraYCamposNumerados()
        Dim Registro As DataRow = Conversor.CrearEstructura()
        Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Operacion) = "V"
        Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Ticket) = 1045
        Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Fecha) = #12/15/2026#
        Dim Texto As String = Conversor.RegistroToTXT(Registro)
        Assert.StartsWith("0:TAPUNTO" & vbCrLf, Texto)
        Assert.Contains(vbCrLf & "2:V" & vbCrLf, Texto)
        Assert.Contains(vbCrLf & "43:1045" & vbCrLf, Texto)
        Assert.Contains(vbCrLf & "13:2026-12-15" & vbCrLf, Texto)
    End Sub

    <Fact>
    Public Sub TXTToRegistroCreaUnRegistroNuevoConLosCamposDelTexto()
        ' Registro starts as Nothing, so TXTToRegistro has to create the row and hand it back
        ' through this variable.
        Dim Registro As DataRow = Nothing
        Dim Texto As String = "0:TAPUNTO" & vbCrLf & "2:V" & vbCrLf & "6:12" & vbCrLf & "9:12.50" & vbCrLf &
                              "13:2026-12-15" & vbCrLf & "43:1045" & vbCrLf
        Assert.True(Conversor.TXTToRegistro(Texto, Registro))
        Assert.Equal("V", CStr(Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Operacion)))
        Assert.Equal(12S, CShort(Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.IdTarjeta)))
        ' The text "12.50" is read as the Decimal 12.5.
        Assert.Equal(12.5D, CDec(Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Monto)))
        Assert.Equal(#12/15/2026#, CDate(Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Fecha)))
        Assert.Equal(1045, CInt(Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Ticket)))
    End Sub

    <Fact>
    Public Sub BooleanViajaComoUnoOCeroYSeLeeDeVuelta()
        Dim Registro As DataRow = Conversor.CrearEstructura()
        Dim Leido As DataRow = Nothing
        Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Aprobado) = True
        Dim Texto As String = Conversor.RegistroToTXT(Registro)
        Assert.Contains(vbCrLf & "37:1" & vbCrLf, Texto)
        Assert.True(Conversor.TXTToRegistro(Texto, Leido))
        Assert.True(CBool(Leido.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Aprobado)))
        Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Aprobado) = False
        Texto = Conversor.RegistroToTXT(Registro)
        Assert.Contains(vbCrLf & "37:0" & vbCrLf, Texto)
        ' Leido already holds the row from the first read, so this second read goes into that row.
        Assert.True(Conversor.TXTToRegistro(Texto, Leido))
        Assert.False(CBool(Leido.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Aprobado)))
    End Sub

    <Fact>
    Public Sub RegistroToTXTNoEscribeCamposLocalesNiTextosEnBlanco()
        Dim Registro As DataRow = Conversor.CrearEstructura()
        Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Titular) = "JUAN PEREZ"
        Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Autorizacion) = "  "
        Dim Texto As String = Conversor.RegistroToTXT(Registro)
        Assert.DoesNotContain("JUAN PEREZ", Texto)
        Assert.DoesNotContain(vbCrLf & "22:", Texto)
    End Sub

    <Fact>
    Public Sub RegistroToTXTDeNothingDevuelveVacio()
        ' A Nothing row gives an empty string, not an error.
        Assert.Equal("", Conversor.RegistroToTXT(Nothing))
    End Sub

    <Fact>
    Public Sub TXTToRegistroCortaLosTextosAlLargoDeSuColumna()
        Dim Registro As DataRow = Nothing
        ' Texts are cut to their column length: Operacion keeps one character, so "VENTA" becomes
        ' "V", and Vencimiento keeps four, so "12/2025XX" becomes "12/2".
        Assert.True(Conversor.TXTToRegistro("0:TAPUNTO" & vbCrLf & "2:VENTA" & vbCrLf & "14:12/2025XX" & vbCrLf, Registro))
        Assert.Equal("V", CStr(Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Operacion)))
        Assert.Equal("12/2", CStr(Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Vencimiento)))
    End Sub

    <Fact>
    Public Sub TXTToRegistroSinDosPuntosDevuelveFalse()
        Dim Registro As DataRow = Nothing
        ' A line without a colon makes the whole read return False.
        Assert.False(Conversor.TXTToRegistro("TAPUNTO" & vbCrLf, Registro))
    End Sub

    <Fact>
    Public Sub TXTToRegistroConOtraCabeceraNoGuardaNada()
        Dim Registro As DataRow = Nothing
        Assert.True(Conversor.TXTToRegistro("0:OTRA" & vbCrLf & "2:V" & vbCrLf, Registro))
        Assert.True(Registro.IsNull(cTAPISOTXTNad.Ms.TAPunto.Cp.Operacion))
    End Sub

    <Fact>
    Public Sub TXTToRegistroConservaLoQueElTextoNoTrae()
        Dim Registro As DataRow = Conversor.CrearEstructura()
        Dim Original As DataRow = Registro
        Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Caja) = "005"
        Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Fecha) = #1/2/2020#
        ' Una linea cuyo numero no es un numero se salta, y una fecha que no empieza con el año
        ' deja la anterior.
        Assert.True(Conversor.TXTToRegistro("0:TAPUNTO" & vbCrLf & "X:R" & vbCrLf & "2:V" & vbCrLf & "13:15/12/2026" & vbCrLf, Registro))
        ' Given an existing row, TXTToRegistro fills that same row. Fields the text does not
        ' bring, like Caja "005", keep their values.
        Assert.Same(Original, Registro)
        Assert.Equal("V", CStr(Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Operacion)))
        Assert.Equal("005", CStr(Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Caja)))
        Assert.Equal(#1/2/2020#, CDate(Registro.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Fecha)))
    End Sub
End Class
