' Stand-in for the WinNT directory provider, which these machines lack (there is no Windows
' domain here); compiled only where $(OS) is not Windows_NT. The network is network.txt in the
' working directory, one "Path SchemaClass" line per entry, e.g. "WinNT://NORDHAFEN Domain" or
' "WinNT://NORDHAFEN/PC0815 Computer"; without that file it is empty. Only the members Form1 calls.
Namespace Global.System.DirectoryServices

    Public Class DirectoryEntry

        Private Const Netzwerk As String = "network.txt"

        Public Property Path As String
        Public Property SchemaClassName As String
        Public Property AuthenticationType As Integer

        Public ReadOnly Property Name As String
            Get
                Return Path.Substring(Path.LastIndexOf("/"c) + 1)
            End Get
        End Property

        ' The entries one level below this one: the domains below "WinNT:", a domain's members below "WinNT://Domain".
        Public ReadOnly Property Children As DirectoryEntry()
            Get
                If Not IO.File.Exists(Netzwerk) Then Return New DirectoryEntry() {}
                Return IO.File.ReadAllLines(Netzwerk).Where(Function(l) l.Contains(" ")).Select(Function(l) New DirectoryEntry With {.Path = l.Substring(0, l.LastIndexOf(" "c)), .SchemaClassName = l.Substring(l.LastIndexOf(" "c) + 1)}).Where(Function(e) e.Path.Substring(0, e.Path.LastIndexOf("/"c)).TrimEnd("/"c) = Path).ToArray()
            End Get
        End Property

    End Class

End Namespace
