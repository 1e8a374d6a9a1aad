' SUSTITUTO (stand-in) de SQL Server: arranca el servidor TDS con los datos de datos.txt.
' Uso: mono ServidorSql.exe [puerto]   (1433 por omisión)
Module Programa
    Sub Main(ByVal args() As String)
        Dim servidor As New ServidorTds()
        servidor.Start(If(args.Length > 0, CInt(args(0)), 1433))
        Console.WriteLine("Sustituto de SQL Server escuchando en 127.0.0.1," & servidor.Puerto)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
