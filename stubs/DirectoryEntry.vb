' Stand-in for the WinNT directory provider, which these machines lack (there is no Windows
' domain here); compiled only where $(OS) is not Windows_NT. The network is network.txt in the
' working directory, one "Path SchemaClass" line per entry, e.g. "WinNT://NORDHAFEN Domain" or
' "WinNT://NORDHAFEN/PC0815 Computer"; without that file it is empty. Only the members Form1 calls.
Namespace Global.System.DirectoryServices

    Public Class DirectoryEntry

        Private Const Netzwerk As String = "network.txt"

        Public Property Path As String
        Public Property SchemaClassName As String

        Public ReadOnly Property Name As String
            Get
                Return Path.Substring(Path.LastIndexOf("/"c) + 1)
            End Get
        End Property

        ' The path one level up: "WinNT:" for a domain, "WinNT://Domain" for an entry of that domain.
        Private ReadOnly Property Elternpfad As String
            Get
                Return Path.Substring(0, Path.LastIndexOf("/"c)).TrimEnd("/"c)
            End Get
        End Property

        ' The entries one level below this one: the domains below "WinNT:", a domain's members below "WinNT://Domain".
        Public ReadOnly Property Children As DirectoryEntry()
            Get
                If Not IO.File.Exists(Netzwerk) Then Return New DirectoryEntry() {}
                Dim eintraege = From zeile In IO.File.ReadAllLines(Netzwerk)
                                Let trenner = zeile.LastIndexOf(" "c)
                                Where trenner >= 0
                                Select New DirectoryEntry With {.Path = zeile.Substring(0, trenner), .SchemaClassName = zeile.Substring(trenner + 1)}
                Return eintraege.Where(Function(e) e.Elternpfad = Path).ToArray()
            End Get
        End Property

    End Class

End Namespace
