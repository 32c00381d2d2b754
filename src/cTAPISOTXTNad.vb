' Converts a card-payment request record between a typed ADO.NET DataRow and a text form made of
' "number:value" lines. CrearEstructura builds a one-row TAPunto table. Its column names come from
' the constants in Ms.TAPunto.Cp, and its defaults are already filled in. RegistroToTXT writes a
' "0:" header with the table name, then writes each written column under the number that
' CampoNumTarjeta gives it. TXTToRegistro reads that text back and uses the header value to choose
' the number-to-name map in NumCampoTarjeta. A field therefore survives a round trip only while
' the two maps stay inverse for its number.
Imports System.Globalization
Imports Nad2010
Public Class cTAPISOTXTNad
    ''' <summary>
    ''' TXTToRegistro calls CTShort, CTInt and CTLng on this helper to turn the text fragments it
    ''' reads into field numbers and column values.
    ''' </summary>
    Private Fto As New Nad2010.NadFormato

    ''' <summary>
    ''' The table and column names are grouped here as constants. Each constant's value is used as a
    ''' DataColumn name and also as a key in the number maps below, so changing a value renames the
    ''' column and changes which text field number reaches it.
    ''' </summary>
    Public Structure Ms
        ''' <summary>
        ''' A Visual Basic structure must declare at least one instance member variable. These
        ''' structures only carry constants, so each one holds an unused private field like this.
        ''' </summary>
        Private Reservado As Object
        Public Structure TAPunto
            Private Reservado As Object
            ''' <summary>
            ''' CrearEstructura uses the literal "TAPunto", which matches this value. The maps
            ''' switch on its upper-case form "TAPUNTO", because RegistroToTXT upper-cases the table
            ''' name.
            ''' </summary>
            Public Const Nombre As String = "TAPunto"
            Public Structure Cp
                Private Reservado As Object
                Public Const Empresa As String = "Empresa"
                Public Const Deposito As String = "Deposito"
                Public Const Caja As String = "Caja"
                Public Const CodProceso As String = "CodProceso"
                Public Const Operacion As String = "Operacion"
                Public Const IdTarjeta As String = "IdTarjeta"
                Public Const Tarjeta As String = "Tarjeta"
                Public Const Titular As String = "Titular"
                Public Const NroTarjeta As String = "NroTarjeta"
                Public Const TrackI As String = "TrackI"
                Public Const TrackII As String = "TrackII"
                Public Const Vencimiento As String = "Vencimiento"
                Public Const CVV As String = "CVV"
                Public Const CI As String = "CI"
                Public Const Manual As String = "Manual"
                Public Const Modo As String = "Modo"
                Public Const NII As String = "NII"
                Public Const RRN As String = "RRN"
                Public Const TPDU As String = "TPDU"
                Public Const FechaHoraTrans As String = "FechaHoraTrans"
                Public Const Fecha As String = "Fecha"
                Public Const Hora As String = "Hora"
                Public Const Plan As String = "Plan"
                Public Const TipoPlan As String = "TipoPlan"
                Public Const Cuotas As String = "Cuotas"
                Public Const Monto As String = "Monto"
                Public Const MontoImp As String = "MontoImp"
                Public Const MontoAcred As String = "MontoAcred"
                Public Const AcredEmp As String = "AcredEmp"
                Public Const Puntos As String = "Puntos"
                Public Const PorcDesc As String = "PorcDesc"
                Public Const Moneda As String = "Moneda"
                Public Const NroDocumento As String = "NroDocumento"
                Public Const NroDocOriginal As String = "NroDocOriginal"
                Public Const Reverso As String = "Reverso"
                Public Const Procesada As String = "Procesada"
                Public Const Aprobado As String = "Aprobado"
                Public Const CodRespuesta As String = "CodRespuesta"
                Public Const Respuesta As String = "Respuesta"
                Public Const Transaccion As String = "Transaccion"
                Public Const Referencia As String = "Referencia"
                Public Const Lote As String = "Lote"
                Public Const Ticket As String = "Ticket"
                Public Const Trace As String = "Trace"
                Public Const Autorizacion As String = "Autorizacion"
                Public Const IdTerminal As String = "IdTerminal"
                Public Const CodComercio As String = "CodComercio"
                Public Const IdSolicitud As String = "IdSolicitud"
                Public Const IdProceso As String = "IdProceso"
                Public Const TextoAdicional As String = "TextoAdicional"
                Public Const FechaCierre As String = "FechaCierre"
                Public Const IDConcentrador As String = "IDConcentrador"
                Public Const IDTarjetaPlan As String = "IDTarjetaPlan"
                Public Const IdTarjetaOFF As String = "IdTarjetaOFF"
                Public Const Estado As String = "Estado"
                Public Const TipoTarjeta As String = "TipoTarjeta"
                Public Const ModoLectura As String = "ModoLectura"
                Public Const TipoTerminal As String = "TipoTerminal"
                Public Const UsuCI As String = "UsuCI"
                Public Const ApNombre As String = "ApNombre"
                Public Const InfAdicionalC57 As String = "InfAdicionalC57"
                Public Const InfAdicionalC59 As String = "InfAdicionalC59"
                Public Const VersionSoft As String = "VersionSoft"
                Public Const VersionCli As String = "VersionCli"
                Public Const RespuestaCaja = "RespuestaCaja"
                Public Const RespuestaIso = "RespuestaIso"
                Public Const ModRegTerminal = "ModRegTerminal"
                Public Const Ruteo As String = "Ruteo"
                Public Const Archivo As String = "Archivo"
                Public Const TipoConexion As String = "TipoConexion"
                Public Const MensajeIso As String = "MensajeIso"
                Public Const InfAdicionalC48 As String = "InfAdicionalC48"
                Public Const TicketOriginal As String = "TicketOriginal"
                Public Const TraceOriginal As String = "TraceOriginal"
                Public Const TransOriginal As String = "TransOriginal"
                Public Const FechaOriginal As String = "FechaOriginal"
                Public Const HoraOriginal As String = "HoraOriginal"
                Public Const OperacionOriginal As String = "OperacionOriginal"
                Public Const ModoOriginal As String = "ModoOriginal"
                Public Const SecId As String = "SecId"
            End Structure
        End Structure
    End Structure

    ''' <summary>
    ''' Builds a new DataTable on every call, adds every column defined in Cp, fills one row with
    ''' defaults and returns that row. The row is attached to its table, so RegistroToTXT can read
    ''' Registro.Table for the table name and column types. TXTToRegistro calls this when it is
    ''' given no row.
    ''' </summary>
    Public Function CrearEstructura() As DataRow
        Dim drReg As DataRow
        Dim dtEst As New DataTable("TAPunto")
        With dtEst
            .TableName = "TAPunto"
            With .Columns
                ' The order of these Add calls is the order RegistroToTXT walks the columns, so it
                ' is also the order of the lines in the generated text.
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Empresa, GetType(String))
                ' A string column with MaxLength rejects longer values on assignment. For that
                ' reason TXTToRegistro cuts incoming text to each column's MaxLength before
                ' storing it.
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Empresa).MaxLength = 6
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Deposito, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Deposito).MaxLength = 6
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Caja, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Caja).MaxLength = 3
                ' Short columns such as this one match none of the typed branches in
                ' TXTToRegistro. They take its final Else, so the raw text is assigned and the
                ' DataRow does the conversion.
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.IdTarjeta, GetType(Short))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Tarjeta, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Tarjeta).MaxLength = 30
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.NroTarjeta, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.NroTarjeta).MaxLength = 20
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Titular, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Titular).MaxLength = 50
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.TrackI, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.TrackI).MaxLength = 80
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.TrackII, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.TrackII).MaxLength = 40
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.CVV, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.CVV).MaxLength = 4
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.CI, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.CI).MaxLength = 12
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Operacion, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Operacion).MaxLength = 1
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Vencimiento, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Vencimiento).MaxLength = 4
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Moneda, GetType(Short))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Monto, GetType(Decimal))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.MontoImp, GetType(Decimal))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.MontoAcred, GetType(Decimal))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.AcredEmp, GetType(Decimal))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Puntos, GetType(Decimal))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.PorcDesc, GetType(Decimal))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.TipoPlan, GetType(Short))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Plan, GetType(Short))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Cuotas, GetType(Short))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Modo, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Modo).MaxLength = 1
                ' Manual is a String column with no MaxLength. The Boolean False assigned to it
                ' below is stored as its text form, so it is written and read back as text rather
                ' than as 1/0.
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Manual, GetType(String))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.NroDocumento, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.NroDocumento).MaxLength = 9
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.NroDocOriginal, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.NroDocOriginal).MaxLength = 9
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Hora, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Hora).MaxLength = 8
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.FechaHoraTrans, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.FechaHoraTrans).MaxLength = 10

                ' Date columns are written as "yyyy-MM-dd" only, so a time part stored here is
                ' lost after a text round trip.
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Fecha, GetType(Date))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Procesada, GetType(Boolean))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Reverso, GetType(Boolean))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Aprobado, GetType(Boolean))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Respuesta, GetType(String))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.TextoAdicional, GetType(String))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.CodRespuesta, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.CodRespuesta).MaxLength = 2
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.CodProceso, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.CodProceso).MaxLength = 6
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Ticket, GetType(Integer))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Trace, GetType(Integer))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Transaccion, GetType(Integer))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Referencia, GetType(Integer))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Lote, GetType(Integer))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.FechaCierre, GetType(Date))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Autorizacion, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Autorizacion).MaxLength = 6
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.CodComercio, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.CodComercio).MaxLength = 15
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.IdTerminal, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.IdTerminal).MaxLength = 8
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.IdSolicitud, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.IdSolicitud).MaxLength = 10
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.IdProceso, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.IdProceso).MaxLength = 10
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.IdTarjetaOFF, GetType(Integer))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Estado, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Estado).MaxLength = 1
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.RespuestaCaja, GetType(Boolean))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.RespuestaIso, GetType(Boolean))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.ModRegTerminal, GetType(Short))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.TipoTarjeta, GetType(Short))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.ModoLectura, GetType(String))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.TipoTerminal, GetType(String))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.ApNombre, GetType(String))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.UsuCI, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.UsuCI).MaxLength = 12
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.IDConcentrador, GetType(Integer))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.IDTarjetaPlan, GetType(Integer))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.NII, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.NII).MaxLength = 4
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.RRN, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.RRN).MaxLength = 12
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.TPDU, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.TPDU).MaxLength = 10
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.InfAdicionalC57, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.InfAdicionalC57).MaxLength = 252

                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.InfAdicionalC59, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.InfAdicionalC59).MaxLength = 252
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.SecId, GetType(Integer))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.VersionSoft, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.VersionSoft).MaxLength = 15
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.VersionCli, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.VersionCli).MaxLength = 6
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Ruteo, GetType(Integer))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.Archivo, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Archivo).MaxLength = 50
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.TipoConexion, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.TipoConexion).MaxLength = 1
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.MensajeIso, GetType(String))
                ' MensajeIso allows far more text than the other fields, but CampoTarjeta excludes
                ' it, so it never appears in the generated text.
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.MensajeIso).MaxLength = 2048
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.InfAdicionalC48, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.InfAdicionalC48).MaxLength = 252
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.TicketOriginal, GetType(Integer))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.TraceOriginal, GetType(Integer))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.TransOriginal, GetType(Integer))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.FechaOriginal, GetType(Date))
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.HoraOriginal, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.HoraOriginal).MaxLength = 8
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.OperacionOriginal, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.OperacionOriginal).MaxLength = 1
                .Add(cTAPISOTXTNad.Ms.TAPunto.Cp.ModoOriginal, GetType(String))
                .Item(cTAPISOTXTNad.Ms.TAPunto.Cp.ModoOriginal).MaxLength = 1


            End With
        End With
        'Inicializo los campos 
        drReg = dtEst.NewRow
        ' Any column not assigned below stays DBNull: Empresa, Deposito, Caja, Operacion, Modo,
        ' NroDocOriginal, FechaHoraTrans, Estado, RespuestaCaja, TipoTarjeta and Archivo.
        ' RegistroToTXT leaves these out of the text until a caller fills them.
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Procesada) = False
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Reverso) = False
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.RespuestaIso) = False
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.CodProceso) = "000000"
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Aprobado) = False
        ' The row starts as not approved and carries response code "N1". That code fits the
        ' two-character limit on CodRespuesta.
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.CodRespuesta) = "N1"
        ' Strings set to "" are not written, because RegistroToTXT drops blank strings. Only
        ' numeric zeros and Boolean flags from these defaults reach the text.
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Respuesta) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.TextoAdicional) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Transaccion) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.IdTarjetaOFF) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Referencia) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.IdTarjeta) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.IDConcentrador) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Tarjeta) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Titular) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.NroTarjeta) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Vencimiento) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.TrackI) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.TrackII) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Moneda) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Monto) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.MontoImp) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.MontoAcred) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.AcredEmp) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Puntos) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.PorcDesc) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Plan) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.TipoPlan) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Cuotas) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Ticket) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Trace) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Lote) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.IDTarjetaPlan) = 0
        ' The Boolean False is stored in the String column Manual as its text form.
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Manual) = False
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Autorizacion) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.IdTerminal) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.CodComercio) = ""
        ' Month, day, hour, minute and second take two digits each, giving ten characters. That
        ' fills the MaxLength of 10 on IdSolicitud exactly. Two calls within the same second get
        ' the same value.
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.IdSolicitud) = Format(Date.Now, "MMddHHmmss")
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.IdProceso) = ""
        ' This second assignment replaces the "000000" set earlier, so a new row starts with
        ' CodProceso "00".
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.CodProceso) = "00"
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.ModRegTerminal) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.ModoLectura) = "00"
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.TipoTerminal) = "04"
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.ApNombre) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.UsuCI) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.CI) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.NroDocumento) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.CVV) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.NII) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.RRN) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.TPDU) = ""
        ' Fecha, FechaCierre and FechaOriginal all start at the current moment. Unless the text
        ' supplies a valid ten-character date, TXTToRegistro leaves that default in place.
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Fecha) = Date.Now
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.FechaCierre) = Date.Now
        ' "HHmmss" gives six characters, within the MaxLength of 8 on Hora.
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Hora) = Format(Date.Now, "HHmmss")
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.VersionSoft) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.VersionCli) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.Ruteo) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.TipoConexion) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.MensajeIso) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.InfAdicionalC48) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.InfAdicionalC57) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.InfAdicionalC59) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.SecId) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.TicketOriginal) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.TraceOriginal) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.TransOriginal) = 0
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.FechaOriginal) = Date.Now
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.HoraOriginal) = Format(Date.Now, "HHmmss")
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.OperacionOriginal) = ""
        drReg.Item(cTAPISOTXTNad.Ms.TAPunto.Cp.ModoOriginal) = ""

        ' The row has to be added before it becomes Rows(0). The caller gets that same, now
        ' attached, row.
        dtEst.Rows.Add(drReg)
        Return dtEst.Rows(0)
    End Function
    ''' <summary>
    ''' Serializes one row into CRLF-terminated lines. The header line comes first, then one
    ''' "number:value" line for each written column. Columns are skipped when they are null, blank
    ''' strings, or excluded by CampoMensaje. Any exception makes the method return an empty string
    ''' instead of a partial text.
    ''' </summary>
    Public Function RegistroToTXT(ByVal Registro As DataRow) As String
        Dim Campo As DataColumn
        Dim Numero As String
        Dim sRta As String
        Try
            ' The header has number 0 and carries the upper-cased table name, for example
            ' "0:TAPUNTO". TXTToRegistro reads this value to choose its number map.
            sRta = "0:" & Registro.Table.TableName.ToUpper & vbCrLf
            For Each Campo In Registro.Table.Columns
                If Not Registro.IsNull(Campo.ColumnName) Then
                    ' For a table other than TAPUNTO, CampoNumero falls through and returns 0, so
                    ' every field of such a table would be numbered 0. For TAPunto, each column
                    ' that CampoTarjeta lets through has a nonzero number.
                    Numero = CampoNumero(Registro.Table.TableName.ToUpper, Campo.ColumnName).ToString
                    ' Columns rejected by CampoTarjeta stay out of the text even when they hold a
                    ' value. Examples are Tarjeta, Titular, Trace and the fields ending in
                    ' "Original".
                    If CampoMensaje(Registro.Table.TableName.ToUpper, Campo.ColumnName) Then
                        Dim TipoDato As String = Registro.Table.Columns.Item(Campo.ColumnName).DataType.ToString
                        If TipoDato = GetType(Boolean).ToString Then
                            ' Booleans are written as 1 or 0. TXTToRegistro reads them back as
                            ' True only when the text converts to 1.
                            sRta &= Numero & ":" & IIf(CBool(Registro.Item(Campo.ColumnName)), 1, 0) & vbCrLf
                        ElseIf TipoDato = GetType(String).ToString Then
                            ' Strings that are empty or only spaces are omitted. Non-blank strings
                            ' are written untrimmed.
                            If Trim(Registro.Item(Campo.ColumnName)) <> "" Then ' Me fijo si el campo string no esta vacio 
                                sRta &= Numero & ":" & Registro.Item(Campo.ColumnName) & vbCrLf
                            End If
                        ElseIf TipoDato = GetType(Date).ToString Then
                            If IsDate(Registro.Item(Campo.ColumnName)) Then
                                ' Dates are written as ten characters, for example a Fecha becomes
                                ' "yyyy-MM-dd" digits. That length is exactly what the Date branch
                                ' of TXTToRegistro requires.
                                sRta &= Numero & ":" & Format(Registro.Item(Campo.ColumnName), "yyyy-MM-dd") & vbCrLf
                            End If
                        Else
                            ' Numbers are turned into text by the & operator, which follows the
                            ' current culture. A Monto of 150.5 is written as "9:150.5" or
                            ' "9:150,5" depending on the machine. TXTToRegistro's Numero accepts
                            ' either separator.
                            sRta &= Numero & ":" & Registro.Item(Campo.ColumnName) & vbCrLf
                        End If
                    End If
                End If
            Next
            Return sRta
        Catch ex As Exception
            ' Any failure while building the text, such as a null Registro, returns an empty
            ' string and never partial text.
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Parses "number:value" lines into Registro. If Registro is Nothing, a fresh row from
    ''' CrearEstructura is created and handed back through the ByRef argument. The result is True
    ''' whenever no exception occurs, even if nothing matched. It is False only when an exception
    ''' stops parsing, and fields stored before that point stay in the row.
    ''' </summary>
    Public Function TXTToRegistro(ByVal Texto As String, ByRef Registro As DataRow) As Boolean
        Dim NombreCampo As String
        Dim ValorCampo As String
        Dim TipoDato As String
        Dim Punto As Int32
        Dim FinCampo As Int32
        Dim RtaOK As Boolean = False
        Dim ValorTmp

        Try
            If IsNothing(Registro) Then
                Registro = CrearEstructura()
            End If
            ' Positions from InStr are 1-based, and 0 means not found. The first line is taken as
            ' the header no matter what number it carries.
            Punto = InStr(1, Texto, ":", vbTextCompare)
            FinCampo = InStr(Punto, Texto, vbCrLf, vbTextCompare)
            If Punto > 0 And FinCampo > 0 Then ' Esto es para el reverso del Titulo de la Tabla 
                NombreCampo = Microsoft.VisualBasic.Left(Texto, Punto - 1)
                ' The header value is kept, trimmed, in ValorCampo. It selects the number map for
                ' every later line. If the first line is not "0:TAPUNTO", NumeroCampo returns ""
                ' for all lines and no field is stored.
                ValorCampo = Mid(Texto, Punto + 1, FinCampo - 1 - Punto).Trim()
                ' A column literally named "0" would not exist, so the header normally stores
                ' nothing.
                If ExisteCampo(NombreCampo, Registro) Then
                    Registro.Item(NombreCampo) = ValorCampo
                End If
                ' Adding 2 steps past the two characters of vbCrLf, so Texto now starts at the
                ' next line.
                Texto = Mid(Texto, FinCampo + 2)
                Punto = InStr(1, Texto, ":", vbTextCompare)
            End If
            ' Each pass consumes one line. The colon search always restarts at the new start of
            ' Texto, and the first colon splits name from value, so a value may itself contain
            ' colons.
            While Punto <> 0
                FinCampo = InStr(Punto, Texto, vbCrLf, vbTextCompare)
                If FinCampo <> 0 Then
                    NombreCampo = Microsoft.VisualBasic.Left(Texto, Punto - 1)
                    ' The text before the colon is a field number. For example, "9" with header
                    ' "TAPUNTO" maps to Monto. A number with no mapping, or one mapped to a name
                    ' that is not a column (such as 27, "Nombre"), gives a name that ExisteCampo
                    ' rejects, and that line is skipped.
                    NombreCampo = NumeroCampo(ValorCampo, Fto.CTShort(NombreCampo))
                    If ExisteCampo(NombreCampo, Registro) Then
                        ' The value is taken untrimmed. The header value, by contrast, is trimmed.
                        ValorTmp = Mid(Texto, Punto + 1, FinCampo - 1 - Punto)
                        TipoDato = Registro.Table.Columns.Item(NombreCampo).DataType.ToString

                        ' Any numeric text other than 1 becomes False, and non-numeric text also
                        ' becomes False. So "1" gives True while "0", "2" and "abc" give False.
                        If TipoDato = GetType(Boolean).ToString Then
                            If IsNumeric(ValorTmp) Then
                                Registro.Item(NombreCampo) = (Fto.CTShort(ValorTmp) = 1)
                            Else
                                Registro.Item(NombreCampo) = False
                            End If
                        ElseIf TipoDato = GetType(String).ToString Then
                            If Registro.Table.Columns.Item(NombreCampo).MaxLength > 0 Then
                                ' The text is cut to the column's MaxLength. For example, "00X"
                                ' for CodRespuesta, whose MaxLength is 2, is stored as "00".
                                ' Columns without a limit, such as Manual, take the whole text.
                                Registro.Item(NombreCampo) = Mid(ValorTmp, 1, Registro.Table.Columns.Item(NombreCampo).MaxLength)
                            Else
                                Registro.Item(NombreCampo) = ValorTmp
                            End If
                        ElseIf TipoDato = GetType(Decimal).ToString OrElse TipoDato = GetType(Double).ToString OrElse TipoDato = GetType(Single).ToString Then
                            ' Numero swaps the decimal separator to match the current culture. It
                            ' returns "0" for empty or non-numeric text, so a bad amount becomes
                            ' zero instead of failing.
                            Registro.Item(NombreCampo) = Numero(ValorTmp)
                        ElseIf TipoDato = GetType(Integer).ToString Then
                            ' Integer and Long columns are converted through the Fto helper, not
                            ' by the DataRow.
                            Registro.Item(NombreCampo) = Fto.CTInt(ValorTmp)
                        ElseIf TipoDato = GetType(Long).ToString Then
                            Registro.Item(NombreCampo) = Fto.CTLng(ValorTmp)
                        ElseIf TipoDato = GetType(Date).ToString Then
                            ' A date is accepted only when it has exactly ten characters and its
                            ' first four characters give a nonzero number, which is the
                            ' "yyyy-MM-dd" shape RegistroToTXT writes. "0000-00-00" is refused by
                            ' the year test, and a value carrying a time part is too long. In both
                            ' cases the earlier value stays.
                            If Len(ValorTmp) = 10 AndAlso Fto.CTInt(Mid(ValorTmp, 1, 4)) <> 0 Then
                                If IsDate(ValorTmp) Then
                                    Registro.Item(NombreCampo) = ValorTmp
                                End If
                            End If
                        Else
                            ' Short columns land here. If the text cannot be converted to the
                            ' column type, the assignment throws, and the Catch ends parsing with
                            ' False.
                            Registro.Item(NombreCampo) = ValorTmp
                        End If
                    End If
                    Texto = Mid(Texto, FinCampo + 2)
                    Punto = InStr(1, Texto, ":", vbTextCompare)
                Else
                    ' A final line without a trailing vbCrLf is ignored. RegistroToTXT ends every
                    ' line with vbCrLf, so its own output is read completely.
                    Exit While
                End If
            End While
            ' This line is reached only if no exception occurred, whether or not any field was
            ' recognized.
            RtaOK = True
        Catch ex As Exception
        End Try
        Return RtaOK
    End Function
    ''' <summary>
    ''' Returns True when Reg has a column whose name matches Campo regardless of letter case.
    ''' TXTToRegistro checks this before every assignment, so an unknown or empty name never reaches
    ''' Registro.Item.
    ''' </summary>
    Private Function ExisteCampo(ByVal Campo As String, ByVal Reg As DataRow) As Boolean
        Dim Columna As DataColumn
        Dim Rta As Boolean = False
        ' A blank name leaves the function with its default result of False.
        If Trim(Campo) = "" Then Exit Function
        For Each Columna In Reg.Table.Columns
            If Columna.ColumnName.ToUpper = Campo.ToUpper Then
                Rta = True
                Exit For
            End If
        Next
        Return Rta
    End Function
    ''' <summary>
    ''' Normalizes numeric text for the current culture and returns it as a string, which the caller
    ''' assigns to a Decimal, Double or Single column. Under a culture using ".", "150,50" becomes
    ''' "150.50". A value that has both separators, such as "1.234,5", becomes "1.234.5", fails
    ''' IsNumeric and comes back as "0".
    ''' </summary>
    Private Function Numero(ByVal ValorNumero As Object) As String
        Dim Tmp As String
        ' An empty value gives "0", so a blank amount stores zero.
        If ValorNumero <> "" Then
            If NumberFormatInfo.CurrentInfo().NumberDecimalSeparator = "." Then
                Tmp = Replace(ValorNumero, ",", ".")
            Else
                Tmp = Replace(ValorNumero, ".", ",")
            End If
            If Not IsNumeric(Tmp) Then Tmp = "0"
        Else
            Tmp = "0"
        End If
        Return Tmp
    End Function
    ''' <summary>
    ''' Decides whether a column is written to the text. For TAPUNTO the exclusion list in
    ''' CampoTarjeta decides. Any other table name lets every column through.
    ''' </summary>
    Private Function CampoMensaje(ByVal Solicitud As String, ByVal Campo As String) As Boolean
        Select Case Solicitud
            Case "TAPUNTO"
                Return CampoTarjeta(Campo)
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Maps a column name to its text field number for the given table. A table name other than
    ''' TAPUNTO has no case, so the Short default 0 is returned.
    ''' </summary>
    Private Function CampoNumero(ByVal Solicitud As String, ByVal Campo As String) As Short
        Select Case Solicitud
            Case "TAPUNTO"
                Return CampoNumTarjeta(Campo)
        End Select
    End Function
    ''' <summary>
    ''' Inverse of CampoNumero, used while reading. The table name comes from the header line. An
    ''' unknown table name gives "", which makes every field of that text skip.
    ''' </summary>
    Private Function NumeroCampo(ByVal Solicitud As String, ByVal Numero As Short) As String
        Select Case Solicitud
            Case "TAPUNTO"
                Return NumCampoTarjeta(Numero)
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Returns False for the columns that are never written to the text. Every other name returns
    ''' True. A name added to this list stops being written by RegistroToTXT, but TXTToRegistro
    ''' still reads it if NumCampoTarjeta maps its number.
    ''' </summary>
    Private Function CampoTarjeta(ByVal Campo As String) As Boolean
        Dim Rta As Boolean = True
        Select Case Campo
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.IdProceso, cTAPISOTXTNad.Ms.TAPunto.Cp.Tarjeta, cTAPISOTXTNad.Ms.TAPunto.Cp.Titular, _
                 cTAPISOTXTNad.Ms.TAPunto.Cp.IdTarjetaOFF, cTAPISOTXTNad.Ms.TAPunto.Cp.RespuestaCaja, cTAPISOTXTNad.Ms.TAPunto.Cp.RespuestaIso, _
                 cTAPISOTXTNad.Ms.TAPunto.Cp.Estado, cTAPISOTXTNad.Ms.TAPunto.Cp.ModRegTerminal, cTAPISOTXTNad.Ms.TAPunto.Cp.TipoTarjeta, "Debito", _
                  cTAPISOTXTNad.Ms.TAPunto.Cp.Referencia, cTAPISOTXTNad.Ms.TAPunto.Cp.Procesada, cTAPISOTXTNad.Ms.TAPunto.Cp.Reverso, _
                  cTAPISOTXTNad.Ms.TAPunto.Cp.ApNombre, cTAPISOTXTNad.Ms.TAPunto.Cp.NII, cTAPISOTXTNad.Ms.TAPunto.Cp.TPDU, _
                  cTAPISOTXTNad.Ms.TAPunto.Cp.Trace, cTAPISOTXTNad.Ms.TAPunto.Cp.FechaHoraTrans, _
                  cTAPISOTXTNad.Ms.TAPunto.Cp.Ruteo, cTAPISOTXTNad.Ms.TAPunto.Cp.Archivo, cTAPISOTXTNad.Ms.TAPunto.Cp.TipoConexion, _
                  cTAPISOTXTNad.Ms.TAPunto.Cp.VersionSoft, cTAPISOTXTNad.Ms.TAPunto.Cp.VersionCli, _
                  cTAPISOTXTNad.Ms.TAPunto.Cp.MensajeIso, cTAPISOTXTNad.Ms.TAPunto.Cp.InfAdicionalC48, _
                  cTAPISOTXTNad.Ms.TAPunto.Cp.TicketOriginal, cTAPISOTXTNad.Ms.TAPunto.Cp.FechaOriginal, cTAPISOTXTNad.Ms.TAPunto.Cp.HoraOriginal, _
                  cTAPISOTXTNad.Ms.TAPunto.Cp.TransOriginal, cTAPISOTXTNad.Ms.TAPunto.Cp.OperacionOriginal, cTAPISOTXTNad.Ms.TAPunto.Cp.TraceOriginal, _
                  cTAPISOTXTNad.Ms.TAPunto.Cp.ModoOriginal


                Rta = False
        End Select
        Return Rta
    End Function
    ''' <summary>
    ''' Number-to-name map for reading TAPunto text. It must mirror CampoNumTarjeta so that a
    ''' written field lands back in the same column. Numbers not listed (0, 18, 21, 46, 48 and
    ''' others) give "", and the line is skipped.
    ''' </summary>
    Private Function NumCampoTarjeta(ByVal Numero As Short) As String
        Dim Nombre As String = ""
        Select Case Numero
            Case 1
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.IdSolicitud
            Case 2
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Operacion
            Case 3
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Modo
            Case 4
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Caja
            Case 5
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Tarjeta
            Case 6
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.IdTarjeta
            Case 7
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.NroTarjeta
            Case 8
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.CodProceso
            Case 9
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Monto
            Case 10
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.MontoAcred
            Case 11
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.AcredEmp
            Case 12
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Hora
            Case 13
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Fecha
            Case 14
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Vencimiento
            Case 15
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Manual
            Case 16
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.PorcDesc
            Case 17
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Puntos
            Case 19
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.TrackII
            Case 20
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.TrackI
            Case 22
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Autorizacion
            Case 23
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.CodRespuesta
            Case 24
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.CodComercio
            Case 27
                ' "Nombre", "TipoCuenta", "MontosAdicionales" and "Debito" are not columns of the
                ' TAPunto table, so ExisteCampo drops lines with these numbers.
                Nombre = "Nombre"
            Case 28
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.CI
            Case 29
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.TipoPlan
            Case 30
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Plan
            Case 31
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Cuotas
            Case 32
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Moneda
            Case 33
                Nombre = "TipoCuenta"
            Case 34
                Nombre = "MontosAdicionales"
            Case 35
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.TipoTerminal
            Case 36
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.TextoAdicional
            Case 37
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Aprobado
            Case 38
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Respuesta
            Case 40
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.IdTerminal
            Case 43
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Ticket
            Case 45
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.FechaCierre
            Case 47
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.CVV
            Case 50
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Transaccion
            Case 55
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Lote
            Case 56
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.NroDocumento
            Case 57
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.NroDocOriginal
            Case 66
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Empresa
            Case 69
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.Deposito
            Case 70
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.UsuCI
            Case 78
                Nombre = "Debito"
            Case 79
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.IDConcentrador
            Case 80
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.IDTarjetaPlan
            Case 81
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.ModoLectura
            Case 82
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.InfAdicionalC59
            Case 83
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.InfAdicionalC57
            Case 84
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.MontoImp
            Case 85
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.SecId
            Case 86
                Nombre = cTAPISOTXTNad.Ms.TAPunto.Cp.RRN
        End Select
        Return Nombre
    End Function
    ''' <summary>
    ''' Name-to-number map for writing TAPunto text. It matches the column name exactly, with no
    ''' case folding. A name that is not listed returns 0, the same number the header uses.
    ''' </summary>
    Private Function CampoNumTarjeta(ByVal Campo As String) As Short
        Dim Numero As Short = 0
        Select Case Campo
            ' "SOLICITUD", "Banda", "FechaCaptura" and "PIN" have numbers here but no entry in
            ' NumCampoTarjeta. None of them is a column of the table, so CrearEstructura's row
            ' never produces them.
            Case "SOLICITUD"
                Numero = 0
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.IdSolicitud
                Numero = 1
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Operacion
                Numero = 2
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Modo
                Numero = 3
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Caja
                Numero = 4
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Tarjeta
                Numero = 5
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.IdTarjeta
                Numero = 6
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.NroTarjeta
                Numero = 7
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.CodProceso
                Numero = 8
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Monto
                Numero = 9
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.MontoAcred
                Numero = 10
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.AcredEmp
                Numero = 11
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Hora
                Numero = 12
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Fecha
                Numero = 13
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Vencimiento
                Numero = 14
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Manual
                Numero = 15
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.PorcDesc
                Numero = 16
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Puntos
                Numero = 17
            ' Number 18 has no reverse entry, so a line "18:..." read by TXTToRegistro is skipped.
            Case "Banda"
                Numero = 18
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.TrackII
                Numero = 19
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.TrackI
                Numero = 20
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Autorizacion
                Numero = 22
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.CodRespuesta
                Numero = 23
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.CodComercio
                Numero = 24
            Case "Nombre"
                Numero = 27
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.CI
                Numero = 28
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.TipoPlan
                Numero = 29
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Plan
                Numero = 30
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Cuotas
                Numero = 31
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Moneda
                Numero = 32
            Case "TipoCuenta"
                Numero = 33
            Case "MontosAdicionales"
                Numero = 34
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.TipoTerminal
                Numero = 35
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.TextoAdicional
                Numero = 36
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Aprobado
                Numero = 37
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Respuesta
                Numero = 38
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.IdTerminal
                Numero = 40
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Ticket
                Numero = 43
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.FechaCierre
                Numero = 45
            Case "FechaCaptura"
                Numero = 46
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.CVV
                Numero = 47
            Case "PIN"
                Numero = 48
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Transaccion
                Numero = 50
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Lote
                Numero = 55
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.NroDocumento
                Numero = 56
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.NroDocOriginal
                Numero = 57
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Empresa
                Numero = 66
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.Deposito
                Numero = 69
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.UsuCI
                Numero = 70
            Case "Debito"
                Numero = 78
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.IDConcentrador
                Numero = 79
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.IDTarjetaPlan
                Numero = 80
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.ModoLectura
                Numero = 81
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.InfAdicionalC59
                Numero = 82
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.InfAdicionalC57
                Numero = 83
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.MontoImp
                Numero = 84
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.SecId
                Numero = 85
            Case cTAPISOTXTNad.Ms.TAPunto.Cp.RRN
                Numero = 86
        End Select
        Return Numero
    End Function
End Class
