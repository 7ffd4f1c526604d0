' Makes a data folder from the schema (*.sql beside this program) and writes the settings of the
' web access site for this machine to the registry.
' Usage: mono Setup.exe DataFolder [WebAccessPort] [SerialNumber] [RegisteredUser]
Imports System.Data.SQLite
Imports System.IO
Imports Microsoft.Win32

Public Module Setup
    Public Sub Main(ByVal Args() As String)
        Dim DataPath As String = Path.GetFullPath(Args(0))
        Directory.CreateDirectory(DataPath)
        Dim Here As String = AppDomain.CurrentDomain.BaseDirectory
        For Each DataFile As String In New String() {"MetaData", "MessageStore", "EdgeQueue", "Email2DBEdgeServerLog", "Email2DBMessageServerLog"}
            Dim FileName As String = Path.Combine(DataPath, DataFile & ".db3")
            If Not File.Exists(FileName) Then
                Dim Schema As String = If(DataFile.EndsWith("Log"), "EventLog", DataFile)
                Using Conn As New SQLiteConnection("Data Source=" & FileName)
                    Conn.Open()
                    Using Cmd As New SQLiteCommand(File.ReadAllText(Path.Combine(Here, Schema & ".sql")), Conn)
                        Cmd.ExecuteNonQuery()
                    End Using
                End Using
            End If
        Next
        Dim Key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\LorlaRo\Email2DB\3\Settings")
        Key.SetValue("DBType", "NONE")
        Key.SetValue("DDFPath", DataPath)
        Key.SetValue("RootPath", DataPath)
        Key.SetValue("WebAccessDNS", "127.0.0.1")
        Key.SetValue("WebAccessPort", If(Args.Length > 1, Args(1), "8005"))
        Key.SetValue("SerialNumber", If(Args.Length > 2, Args(2), ""))
        Key.SetValue("RegisteredUser", If(Args.Length > 3, Args(3), ""))
        Key.Close()
        Console.WriteLine("Data folder " & DataPath & " ready; settings written.")
    End Sub
End Module
