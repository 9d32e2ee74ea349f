' Stand-in for the Windows service manager, which these machines lack; compiled only where $(OS)
' is not Windows_NT. It knows the services listed in services.txt in the working directory, one
' "DisplayName=Status" line each (Running, Stopped or StopPending), and has only the members Form1
' calls. Like a real service, a stopped one is StopPending for half a second before it is Stopped.
Namespace Global.System.ServiceProcess

    Public Enum ServiceControllerStatus
        Stopped = 1
    End Enum

    Public Class ServiceController

        Private Const Dienstliste As String = "services.txt"

        Public ReadOnly Property DisplayName As String

        Private Sub New(ByVal name As String)
            DisplayName = name
        End Sub

        Public Shared Function GetServices() As ServiceController()
            If Not IO.File.Exists(Dienstliste) Then Return New ServiceController() {}
            Return IO.File.ReadAllLines(Dienstliste).Where(Function(l) l.Contains("=")).Select(Function(l) New ServiceController(l.Split("="c)(0))).ToArray()
        End Function

        Public ReadOnly Property CanStop As Boolean
            Get
                Return Zustand = "Running"
            End Get
        End Property

        Public Sub [Stop]()
            Zustand = "StopPending"
        End Sub

        Public Sub Start()
            If Zustand <> "Stopped" Then Throw New InvalidOperationException("Der Dienst " & DisplayName & " läuft noch.")
            Zustand = "Running"
        End Sub

        Public Sub WaitForStatus(ByVal status As ServiceControllerStatus, ByVal timeout As TimeSpan)
            Dim uhr = Diagnostics.Stopwatch.StartNew()
            Do Until Zustand = status.ToString()
                If uhr.Elapsed > timeout Then Throw New TimeoutException("Der Dienst " & DisplayName & " ist nicht " & status.ToString() & ".")
                Threading.Thread.Sleep(100)
            Loop
        End Sub

        ' The status as services.txt holds it now, so every instance sees what another one wrote.
        Private Property Zustand As String
            Get
                Dim wert = IO.File.ReadAllLines(Dienstliste).First(Function(l) l.StartsWith(DisplayName & "=")).Substring(DisplayName.Length + 1)
                If wert = "StopPending" AndAlso IO.File.GetLastWriteTime(Dienstliste).AddSeconds(0.5) < Date.Now Then Return "Stopped"
                Return wert
            End Get
            Set(ByVal wert As String)
                IO.File.WriteAllLines(Dienstliste, IO.File.ReadAllLines(Dienstliste).Select(Function(l) If(l.StartsWith(DisplayName & "="), DisplayName & "=" & wert, l)))
            End Set
        End Property

    End Class

End Namespace
