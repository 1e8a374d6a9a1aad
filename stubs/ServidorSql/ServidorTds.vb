' SUSTITUTO (stand-in) de SQL Server: habla la parte de TDS 7.4 que usa SqlClient (PRELOGIN,
' LOGIN7 y llamadas RPC a procedimientos almacenados) y ejecuta los procedimientos de
' Procedimientos.vb sobre las tablas en memoria. Notas del protocolo en ../shared/TDS.md.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class ServidorTds
    Private Shared ReadOnly Colacion As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Fecha1900 As New Date(1900, 1, 1)
    Private Const TamanoPaquete As Integer = 4096

    Private escucha As TcpListener
    Public ReadOnly Property Puerto As Integer
    Public ReadOnly Property Procedimientos As Procedimientos

    ''' <summary>Carga los datos del archivo indicado, o de datos.txt junto al programa.</summary>
    Public Sub New(Optional ByVal rutaDatos As String = Nothing)
        If rutaDatos Is Nothing Then rutaDatos = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "datos.txt")
        Procedimientos = New Procedimientos(File.ReadAllLines(rutaDatos, Encoding.UTF8))
    End Sub

    ''' <summary>Escucha en 127.0.0.1; el puerto 0 toma uno libre.</summary>
    Public Sub Start(Optional ByVal puerto As Integer = 0)
        escucha = New TcpListener(IPAddress.Loopback, puerto)
        escucha.Start()
        _Puerto = CType(escucha.LocalEndpoint, IPEndPoint).Port
        Dim hilo As New Thread(AddressOf Aceptar) With {.IsBackground = True}
        hilo.Start()
    End Sub

    Public Sub [Stop]()
        escucha.Stop()
    End Sub

    Private Sub Aceptar()
        Try
            Do
                Dim cliente As TcpClient = escucha.AcceptTcpClient()
                Dim hilo As New Thread(Sub() Atender(cliente)) With {.IsBackground = True}
                hilo.Start()
            Loop
        Catch ex As Exception
            ' El servidor se detuvo.
        End Try
    End Sub

    Private Sub Atender(ByVal cliente As TcpClient)
        Using cliente
            Dim flujo As NetworkStream = cliente.GetStream()
            Try
                Do
                    Dim tipo As Byte
                    Dim mensaje As Byte() = LeerMensaje(flujo, tipo)
                    If mensaje Is Nothing Then Exit Do
                    Dim respuesta As New Escritor()
                    Select Case tipo
                        Case &H12
                            PreLogin(respuesta)
                        Case &H10
                            Login(respuesta)
                        Case &H3
                            Rpc(mensaje, respuesta)
                        Case &H6
                            respuesta.Done(&HFD, &H20, 0, 0)
                        Case Else
                            ' A SQL batch reaches this branch and only gets an empty DONE, whereas
                            ' SQL Server would run its text and return results.
                            respuesta.Done(&HFD, 0, 0, 0)
                    End Select
                    Enviar(flujo, respuesta.ToArray())
                Loop
            Catch ex As IOException
                ' El cliente cerró la conexión.
            End Try
        End Using
    End Sub

    ''' <summary>Junta los paquetes de un mensaje hasta el que trae el estado 0x01 (último).</summary>
    Private Shared Function LeerMensaje(ByVal flujo As Stream, ByRef tipo As Byte) As Byte()
        Dim mensaje As New MemoryStream()
        Do
            Dim encabezado As Byte() = LeerExacto(flujo, 8)
            If encabezado Is Nothing Then Return Nothing
            tipo = encabezado(0)
            Dim largo As Integer = encabezado(2) * 256 + encabezado(3)
            Dim datos As Byte() = LeerExacto(flujo, largo - 8)
            If datos Is Nothing Then Return Nothing
            mensaje.Write(datos, 0, datos.Length)
            If (encabezado(1) And 1) = 1 Then Return mensaje.ToArray()
        Loop
    End Function

    Private Shared Function LeerExacto(ByVal flujo As Stream, ByVal cuantos As Integer) As Byte()
        Dim datos(cuantos - 1) As Byte
        Dim leidos As Integer = 0
        While leidos < cuantos
            Dim n As Integer = flujo.Read(datos, leidos, cuantos - leidos)
            If n <= 0 Then Return Nothing
            leidos += n
        End While
        Return datos
    End Function

    ''' <summary>Parte la respuesta en paquetes de tipo 0x04 de a lo más 4096 bytes.</summary>
    Private Shared Sub Enviar(ByVal flujo As Stream, ByVal datos As Byte())
        Dim inicio As Integer = 0
        Dim numero As Byte = 1
        Do
            Dim cuantos As Integer = Math.Min(TamanoPaquete - 8, datos.Length - inicio)
            Dim ultimo As Boolean = inicio + cuantos >= datos.Length
            Dim largo As Integer = cuantos + 8
            Dim encabezado As Byte() = {&H4, CByte(If(ultimo, 1, 0)), CByte(largo \ 256), CByte(largo Mod 256), 0, 0, numero, 0}
            flujo.Write(encabezado, 0, 8)
            flujo.Write(datos, inicio, cuantos)
            inicio += cuantos
            numero = CByte((numero + 1) Mod 256)
            If ultimo Then Exit Do
        Loop
        flujo.Flush()
    End Sub

    Private Shared Sub PreLogin(ByVal r As Escritor)
        ' Tabla de opciones (token, posición y largo en big-endian) y luego sus datos.
        Dim opciones As Byte()() = {New Byte() {&HF, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0}}
        Dim tokens As Byte() = {0, 1, 2, 4}
        Dim posicion As Integer = tokens.Length * 5 + 1
        For i As Integer = 0 To tokens.Length - 1
            r.Bytes(tokens(i), 0, CByte(posicion), 0, CByte(opciones(i).Length))
            posicion += opciones(i).Length
        Next
        r.Bytes(&HFF)
        For Each opcion As Byte() In opciones
            r.Bytes(opcion)
        Next
    End Sub

    Private Shared Sub Login(ByVal r As Escritor)
        r.Token(&HE3, Function(c) c.Bytes(1).BVarchar("escolar").BVarchar("master"))
        r.Token(&HE3, Function(c) c.Bytes(7, 5).Bytes(Colacion).Bytes(0))
        r.Token(&HE3, Function(c) c.Bytes(4).BVarchar("4096").BVarchar("4096"))
        r.Token(&HAD, Function(c) c.Bytes(1, &H74, 0, 0, 4).BVarchar("ServidorSql").Bytes(&HF, 0, 7, &HD0))
        r.Done(&HFD, 0, 0, 0)
    End Sub

    Private Sub Rpc(ByVal mensaje As Byte(), ByVal r As Escritor)
        Dim nombre As String = ""
        Try
            Dim lector As New BinaryReader(New MemoryStream(mensaje))
            lector.BaseStream.Position = lector.ReadUInt32()
            Dim largo As Integer = lector.ReadUInt16()
            ' SqlClient sends some system procedures, such as sp_executesql, by number. SQL Server
            ' accepts those calls, but here they fail with an error.
            If largo = &HFFFF Then Throw New NotSupportedException("Procedimiento por número")
            nombre = Encoding.Unicode.GetString(lector.ReadBytes(largo * 2))
            lector.ReadUInt16()
            Dim parametros As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            While lector.BaseStream.Position < mensaje.Length
                Dim nombreParametro As String = Encoding.Unicode.GetString(lector.ReadBytes(lector.ReadByte() * 2))
                lector.ReadByte()
                parametros(nombreParametro) = LeerValor(lector)
            End While
            Dim resultados As List(Of Object)
            ' Every procedure call on every connection runs one at a time under this lock, whereas
            ' SQL Server runs sessions concurrently.
            SyncLock Procedimientos
                resultados = Procedimientos.Ejecutar(nombre, parametros)
            End SyncLock
            For Each resultado As Object In resultados
                If TypeOf resultado Is DataTable Then
                    EscribirTabla(r, CType(resultado, DataTable))
                Else
                    r.Done(&HFF, &H11, &HC5, CLng(resultado))
                End If
            Next
            r.Bytes(&H79).Int(0)
            r.Done(&HFE, 0, &HE0, 0)
        Catch ex As Exception
            Dim salida As New Escritor()
            ' Every failure goes back as error 50000, severity 16, carrying the exception's
            ' message. SQL Server would report the real error number, and a caught exception here
            ' never closes the connection.
            salida.Token(&HAA, Function(c) c.Int(50000).Bytes(1, 16).UsVarchar(ex.Message).BVarchar("ServidorSql").BVarchar(nombre).Int(1))
            salida.Done(&HFE, 2, &HE0, 0)
            r.Reemplazar(salida)
        End Try
    End Sub

    ''' <summary>Lee TYPE_INFO y el valor de un parámetro; NULL da DBNull.</summary>
    Private Shared Function LeerValor(ByVal l As BinaryReader) As Object
        Dim tipo As Byte = l.ReadByte()
        Select Case tipo
            Case &H26, &H68, &H6D, &H6F
                l.ReadByte()
                Dim largo As Integer = l.ReadByte()
                If largo = 0 Then Return DBNull.Value
                Dim datos As Byte() = l.ReadBytes(largo)
                Select Case tipo
                    Case &H26
                        If largo = 1 Then Return CInt(datos(0))
                        If largo = 2 Then Return CInt(BitConverter.ToInt16(datos, 0))
                        If largo = 4 Then Return BitConverter.ToInt32(datos, 0)
                        Return BitConverter.ToInt64(datos, 0)
                    Case &H68
                        Return datos(0) <> 0
                    Case &H6D
                        If largo = 4 Then Return CDbl(BitConverter.ToSingle(datos, 0))
                        Return BitConverter.ToDouble(datos, 0)
                    Case Else
                        If largo = 4 Then Return Fecha1900.AddDays(BitConverter.ToUInt16(datos, 0)).AddMinutes(BitConverter.ToUInt16(datos, 2))
                        Return Fecha1900.AddDays(BitConverter.ToInt32(datos, 0)).AddMilliseconds(BitConverter.ToUInt32(datos, 4) * 10 / 3.0)
                End Select
            Case &H6A, &H6C
                l.ReadByte()
                l.ReadByte()
                Dim escala As Integer = l.ReadByte()
                Dim largo As Integer = l.ReadByte()
                If largo = 0 Then Return DBNull.Value
                Dim signo As Byte = l.ReadByte()
                Dim magnitud As Byte() = l.ReadBytes(largo - 1)
                Dim valor As Decimal = 0
                For i As Integer = magnitud.Length - 1 To 0 Step -1
                    valor = valor * 256 + magnitud(i)
                Next
                valor /= CDec(Math.Pow(10, escala))
                Return If(signo = 1, valor, -valor)
            Case &HAF, &HA7, &HE7, &HEF
                Dim codificacion As Encoding = If(tipo = &HE7 OrElse tipo = &HEF, Encoding.Unicode, Encoding.GetEncoding(1252))
                Dim maximo As Integer = l.ReadUInt16()
                l.ReadBytes(5)
                If maximo = &HFFFF Then Return LeerPlp(l, codificacion)
                Dim largo As Integer = l.ReadUInt16()
                If largo = &HFFFF Then Return DBNull.Value
                Return codificacion.GetString(l.ReadBytes(largo))
            Case Else
                ' Only integer, bit, float, datetime, decimal/numeric and character parameter
                ' types are read; any other type fails the call. SQL Server accepts many more
                ' types, such as varbinary, uniqueidentifier and date.
                Throw New NotSupportedException("Tipo de parámetro no soportado: 0x" & Hex(tipo))
        End Select
    End Function

    Private Shared Function LeerPlp(ByVal l As BinaryReader, ByVal codificacion As Encoding) As Object
        If l.ReadUInt64() = ULong.MaxValue Then Return DBNull.Value
        Dim datos As New MemoryStream()
        Do
            Dim trozo As Integer = CInt(l.ReadUInt32())
            If trozo = 0 Then Exit Do
            datos.Write(l.ReadBytes(trozo), 0, trozo)
        Loop
        Return codificacion.GetString(datos.ToArray())
    End Function

    ''' <summary>COLMETADATA, un ROW por fila y DONEINPROC con el número de filas.</summary>
    Private Shared Sub EscribirTabla(ByVal r As Escritor, ByVal tabla As DataTable)
        r.Bytes(&H81).Corto(tabla.Columns.Count)
        For Each columna As DataColumn In tabla.Columns
            r.Int(0).Corto(1)
            Select Case Type.GetTypeCode(columna.DataType)
                Case TypeCode.Int32
                    r.Bytes(&H26, 4)
                Case TypeCode.DateTime
                    r.Bytes(&H6F, 8)
                Case TypeCode.Double
                    r.Bytes(&H6D, 8)
                Case Else
                    ' Every column that is not Int32, DateTime or Double, decimals included, is
                    ' described as nvarchar and sent as text. SQL Server would keep the column's
                    ' own type.
                    r.Bytes(&HE7).Corto(8000).Bytes(Colacion)
            End Select
            r.BVarchar(columna.ColumnName)
        Next
        For Each fila As DataRow In tabla.Rows
            r.Bytes(&HD1)
            For Each columna As DataColumn In tabla.Columns
                Dim valor As Object = fila(columna)
                Dim nulo As Boolean = valor Is DBNull.Value
                Select Case Type.GetTypeCode(columna.DataType)
                    Case TypeCode.Int32
                        If nulo Then r.Bytes(0) Else r.Bytes(4).Int(CInt(valor))
                    Case TypeCode.DateTime
                        If nulo Then
                            r.Bytes(0)
                        Else
                            Dim fecha As Date = CDate(valor)
                            r.Bytes(8).Int((fecha.Date - Fecha1900).Days).Int(CInt(Math.Round(fecha.TimeOfDay.TotalMilliseconds * 0.3)))
                        End If
                    Case TypeCode.Double
                        If nulo Then r.Bytes(0) Else r.Bytes(8).Bytes(BitConverter.GetBytes(CDbl(valor)))
                    Case Else
                        If nulo Then
                            r.Corto(&HFFFF)
                        Else
                            Dim texto As Byte() = Encoding.Unicode.GetBytes(CStr(valor))
                            r.Corto(texto.Length).Bytes(texto)
                        End If
                End Select
            Next
        Next
        r.Done(&HFF, &H11, &HC1, tabla.Rows.Count)
    End Sub

    ''' <summary>Arma los tokens de una respuesta, en little-endian.</summary>
    Private Class Escritor
        Private datos As New MemoryStream()

        Public Function Bytes(ByVal ParamArray valores() As Byte) As Escritor
            datos.Write(valores, 0, valores.Length)
            Return Me
        End Function

        Public Function Corto(ByVal valor As Integer) As Escritor
            Return Bytes(BitConverter.GetBytes(CUShort(valor)))
        End Function

        Public Function Int(ByVal valor As Integer) As Escritor
            Return Bytes(BitConverter.GetBytes(valor))
        End Function

        Public Function BVarchar(ByVal texto As String) As Escritor
            Return Bytes(CByte(texto.Length)).Bytes(Encoding.Unicode.GetBytes(texto))
        End Function

        Public Function UsVarchar(ByVal texto As String) As Escritor
            Return Corto(texto.Length).Bytes(Encoding.Unicode.GetBytes(texto))
        End Function

        ''' <summary>Token con su largo en USHORT antes del cuerpo.</summary>
        Public Function Token(ByVal tipo As Byte, ByVal cuerpo As Func(Of Escritor, Escritor)) As Escritor
            Dim contenido As Byte() = cuerpo(New Escritor()).ToArray()
            Return Bytes(tipo).Corto(contenido.Length).Bytes(contenido)
        End Function

        ''' <summary>DONE, DONEINPROC o DONEPROC: estado, comando y número de filas.</summary>
        Public Function Done(ByVal tipo As Byte, ByVal estado As Integer, ByVal comando As Integer, ByVal filas As Long) As Escritor
            Return Bytes(tipo).Corto(estado).Corto(comando).Bytes(BitConverter.GetBytes(filas))
        End Function

        Public Sub Reemplazar(ByVal otro As Escritor)
            datos = otro.datos
        End Sub

        Public Function ToArray() As Byte()
            Return datos.ToArray()
        End Function
    End Class
End Class
