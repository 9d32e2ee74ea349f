' Runs a maintenance pass when the form loads that adds the Java -noverify option to launcher
' files and reports each step in StatusBox through Status. If a service displayed as
' SWServiceWrapper exists, Form1_Load stops it, patches the *.conf files in the folder found by
' GetSWServiceWrapperPfad, and starts it again; StartUmstellungServiceWrapper returns True on
' failure. When that result is False, StartUmstellungLocal patches the *.vbs files under the
' swhandelj folder in two passes, first adding -noverify and then turning .run calls into .exec.
' The StatusBox text built up along the way becomes the log that WriteLogFile writes to a server
' share, whose name is read from swhandelj.ini through gibIPAdresseServer and Middle.
Imports System.IO
Imports System.Security
Imports System.Security.AccessControl
Imports System.ServiceProcess
Imports Microsoft.VisualBasic.FileIO
Imports System.Globalization


''' <summary>
''' Every step runs as an instance method on the UI thread, started from Form1_Load or a button
''' handler, so Status has to force a repaint for progress to show.
''' </summary>
Public Class Form1

    Dim istAnMerker As New Dictionary(Of String, Boolean)

    ''' <summary>
    ''' Closing by hand skips WriteLogFile and the timer.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Runs the whole conversion as soon as the form loads, before the user can act; the form only
    ''' appears interactive once this handler returns.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        txtprotokollpfad.Visible = False

        Status("Das Tool wurde durch den Benutzer gestartet.")

        Dim ret As Boolean

        ' The service pass runs only when a service with this display name exists; otherwise ret
        ' keeps its default False and only the local pass below runs.
        If SWServiceWrapperVorhanden()

            Status("SWServiceWrapper wurde gefunden !")

            Dim deinDienst As ServiceController

            ' Each service with a matching display name that accepts a stop is stopped before its
            ' conf files are rewritten.
            For Each deinDienst In ServiceController.GetServices()

                If deinDienst.DisplayName = "SWServiceWrapper" Then

                    If deinDienst.CanStop = True Then

                        Try
                            deinDienst.Stop()
                            ' Start below fails while the stop is still pending.
                            deinDienst.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(30))
                        Catch ex As Exception
                            Status("Fehler beim stoppen des Dienstes !")

                        End Try

                        ' Written after the Try, so it also appears when Stop threw.
                        Status("SWServiceWrapper wird beendet")

                    End If

                End If

            Next

            ' True means a missing conf folder or a failing file; the service is started again in
            ' either case.
            ret = StartUmstellungServiceWrapper()

            For Each deinDienst In ServiceController.GetServices()

                If deinDienst.DisplayName = "SWServiceWrapper" Then

                    Try


                        ' Start is tried whatever the current status; an exception, such as for a
                        ' service that is already running, is only logged.
                        deinDienst.Start()

                        Status("Es wird versucht den Dienst zu starten .....")

                    Catch ex As Exception
                        Status("Fehler beim Starten des Dienstes !")

                    End Try


                End If

            Next

            ' ret is inverted here: False means success, True means failure.
            If ret = False Then
                Status("=====================================================================")
                Status("                    Umstellung erfolgreich beendet")
                Status("=====================================================================")
                StatusBox.BackColor = Color.LightGreen
            Else
                Status("=====================================================================")
                Status("                    Umstellung war nicht erfolgreich !")
                Status("=====================================================================")
                StatusBox.BackColor = Color.LightCoral
            End If

        End If

        ' Also reached when no service exists, because ret is then still False; a failed service
        ' pass skips the local pass, and no log file is written for it.
        If ret = False Then
            StartUmstellungLocal()
        End If

    End Sub


    ''' <summary>
    ''' Appends the text plus a line break to StatusBox; Refresh repaints at once, because the
    ''' callers do long synchronous work on the UI thread and the text would otherwise appear only
    ''' after they return. StatusBox.Text later becomes the full log content.
    ''' </summary>
    Public Sub Status(ByVal statustext As String)

        StatusBox.Text = StatusBox.Text + statustext + vbNewLine
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Returns True when anything failed and False otherwise; an error in one file sets the flag,
    ''' but the loop still goes on to the next file.
    ''' </summary>
    Private Function StartUmstellungServiceWrapper() As Boolean

        StatusBox.BackColor = Color.White

        Dim ordnerPfad As String
        Dim ret = False
        Dim confPfad As String = Nothing


        ' Nothing when no drive has the conf folder; otherwise a path that ends in a backslash,
        ' which lets file names be appended by plain concatenation.
        ordnerPfad = GetSWServiceWrapperPfad()


        Status("=====================================================================")
        Status("Beginn der Noverify-Umstellung für SWServiceWrapper")
        Status("=====================================================================")

        If ordnerPfad Is Nothing Then
            Status("Fehler: Der Ordner swcjava\klassen\servicewrapper\conf wurde auf keinem Laufwerk gefunden !")
            Return True
        End If

        Dim dinfo As New DirectoryInfo(ordnerPfad)

        Dim finfos As FileInfo()
        Dim finfo As FileInfo

        ' Only the top folder is searched, not its subfolders.
        finfos = dinfo.GetFiles("*.conf")

        For Each finfo In finfos
            confPfad = ordnerPfad + finfo.Name


            Status("Lese " + confPfad + " ein ....")

            Dim noverifyParmeterIstVorhanden As Boolean = False
            Dim dateiinhalt As String
            Try
                'Die Datei einlesen
                Call RemoveWriteProtection(confPfad)

                Using reader As New StreamReader(confPfad)

                    dateiinhalt = reader.ReadToEnd()


                    ' Any occurrence of -noverify, even inside a comment, counts as done, and the
                    ' file is not rewritten.
                    If dateiinhalt.Contains("-noverify") Then

                        Status("Der Noverify-Parameter ist bereits in der " + confPfad + " hinterlegt ! [OK]")

                        noverifyParmeterIstVorhanden = True

                    Else


                    End If

                    reader.Close()
                End Using

                'Datei muss umgeschrieben werden

                If noverifyParmeterIstVorhanden = False Then

                    Status("Der Noverify-Parameter wird in der  " + confPfad + "hinterlegt ...")

                    ' Uncomments the first additional-argument entry and gives it the value
                    ' -noverify, so "#wrapper.java.additional.1=" becomes
                    ' "wrapper.java.additional.1=-noverify". Without such a line the text stays
                    ' unchanged but is still written back and reported as done.
                    dateiinhalt = dateiinhalt.Replace("#wrapper.java.additional.1=", "wrapper.java.additional.1=-noverify")


                    'Datei schreiben

                    Using writer As New StreamWriter(confPfad, False)
                        ' With append set to False the writer truncates the file, so the modified
                        ' text replaces the old content completely.
                        writer.Write(dateiinhalt)
                        writer.Close()

                    End Using

                    Status("Der Noverify-Parameter wurde in der " + confPfad + " hinterlegt [OK]")


                End If
                Status(vbNewLine)
            Catch ex As Exception
                ' Err mirrors the caught exception: number 5 gets the access-denied message and
                ' every other number gets the generic one with a stack trace. Both branches set
                ' the failure flag.
                If Err.Number = 5 Then
                    Status("Fehler: Der Zugriff auf die run.vbs wurde verweigert, bitte überprüfen Sie, ob Sie ausreichende Rechte haben oder kontaktieren Sie Nordhafen IT !")
                    ret = True

                Else
                    Status("Unerwateter Fehler: " & Err.Number & ex.Message & ex.StackTrace.ToString)

                    Status("Es ist ein unerwateter Fehler aufgetreten. Bitte kontaktieren Sie Nordhafen IT !")
                    ret = True

                End If

            End Try

        Next

        Return ret

    End Function

    ''' <summary>
    ''' Patches the swhandelj *.vbs files in two passes over one file list, then reports the
    ''' combined result and writes the log. On success it closes the form after 15 seconds through
    ''' Timer1. Called from Form1_Load and from btnUmstellungStarten.
    ''' </summary>
    Private Sub StartUmstellungLocal()


        StatusBox.BackColor = Color.White

        Dim ordnerPfad As String
        ' Set by a missing folder or a failing file in any of the passes; it decides the log name,
        ' the colour and whether the tool closes itself.
        Dim ret = False
        Dim runvbsPfad As String = Nothing


        ' Same drive search as GetSWServiceWrapperPfad: Nothing or a path with a trailing
        ' backslash.
        ordnerPfad = getswhandeljpfad()


        Status("=====================================================================")
        Status("                    Beginn der Noverify-Umstellung")
        Status("=====================================================================")

        ' Laufwerk von swhandelj geht los
        '---------------------------------------------------------------------------------
        Dim finfos As FileInfo() = {}
        Dim finfo As FileInfo

        ' Because finfos starts as an empty array, both loops run zero times when the folder is
        ' missing, and only the failure report remains.
        If ordnerPfad Is Nothing Then
            Status("Fehler: Der Ordner swhandelj wurde auf keinem Laufwerk gefunden !")
            ret = True
        Else
            Dim dinfo As New DirectoryInfo(ordnerPfad)
            ' Only .vbs files in the top folder are processed.
            finfos = dinfo.GetFiles("*.vbs")
        End If

        For Each finfo In finfos
            runvbsPfad = ordnerPfad + finfo.Name


            Status("Lese " + runvbsPfad + " ein ....")

            Dim noverifyParmeterIstVorhanden As Boolean = False
            Dim dateiinhalt As String
            Try
                'Die Datei einlesen
                Call RemoveWriteProtection(runvbsPfad)

                Using reader As New StreamReader(runvbsPfad)

                    dateiinhalt = reader.ReadToEnd()


                    ' The check looks for the text anywhere in the file.
                    If dateiinhalt.Contains("-noverify") Then

                        Status("Der Noverify-Parameter ist bereits in der run.vbs hinterlegt ! [OK]")

                        noverifyParmeterIstVorhanden = True

                    Else


                    End If

                    reader.Close()
                End Using

                'Datei muss umgeschrieben werden

                If noverifyParmeterIstVorhanden = False Then

                    Status("Der Noverify-Parameter wird in der  " + runvbsPfad + "hinterlegt ...")

                    ' Each javaw.exe in the file gains the option, so "javaw.exe -jar x" becomes
                    ' "javaw.exe -noverify -jar x". A file without javaw.exe is written back
                    ' unchanged.
                    dateiinhalt = dateiinhalt.Replace("javaw.exe", "javaw.exe -noverify")


                    'Datei schreiben

                    Using writer As New StreamWriter(runvbsPfad, False)
                        writer.Write(dateiinhalt)
                        writer.Close()

                    End Using

                    Status("Der Noverify-Parameter  wurde in der " + runvbsPfad + " hinterlegt [OK]")


                End If
                Status(vbNewLine)
            Catch ex As Exception
                If Err.Number = 5 Then
                    Status("Fehler: Der Zugriff auf die run.vbs wurde verweigert, bitte überprüfen Sie, ob Sie ausreichende Rechte haben oder kontaktieren Sie Nordhafen IT !")
                    ret = True

                Else
                    Status("Unerwateter Fehler: " & Err.Number & ex.Message & ex.StackTrace.ToString)

                    Status("Es ist ein unerwateter Fehler aufgetreten. Bitte kontaktieren Sie Nordhafen IT !")
                    ret = True

                End If

            End Try

        Next

        '---------------------------------------------------------------------------------
        ' Laufwerk von swhandelj endet
        '---------------------------------------------------------------------------------

        ' Laufwerk von swhandelj geht los
        '---------------------------------------------------------------------------------
        ordnerPfad = getswhandeljpfad()

        Status("=====================================================================")
        Status("                    Beginn der Execute-Befehl Umstellung")
        Status("=====================================================================")

        ' Reuses the file list from the first pass, but each file is read again, so this pass sees
        ' the -noverify edits already written. If the folder is missing, the list is still empty.
        For Each finfo In finfos
            runvbsPfad = ordnerPfad + finfo.Name


            Status("Lese " + runvbsPfad + " ein ....")

            Dim executeParmeterIstVorhanden As Boolean = False
            Dim dateiinhalt As String
            Try
                'Die Datei einlesen
                Call RemoveWriteProtection(runvbsPfad)

                Using reader As New StreamReader(runvbsPfad)

                    dateiinhalt = reader.ReadToEnd()


                    ' Any "exec" substring, even one inside a longer word, skips the file.
                    If dateiinhalt.Contains("exec") Then

                        Status("Der exec-Befehl ist bereits in der run.vbs hinterlegt ! [OK]")

                        executeParmeterIstVorhanden = True

                    Else


                    End If

                    reader.Close()
                End Using

                'Datei muss umgeschrieben werden

                'Prüfen ob der Execute in der Datei steht, falls ja nicht umstellen

                If executeParmeterIstVorhanden = False Then

                    Status("Der exec-Befehl wird in der  " + runvbsPfad + "hinterlegt ...")

                    ' Replaces each case-sensitive call ".run" with ".exec"; "run" inside other
                    ' words or paths and other spellings such as ".Run" stay unchanged.
                    dateiinhalt = System.Text.RegularExpressions.Regex.Replace(dateiinhalt, "\.run\b", ".exec")


                    'Datei schreiben

                    Using writer As New StreamWriter(runvbsPfad, False)
                        writer.Write(dateiinhalt)
                        writer.Close()

                    End Using

                    Status("Der exec-Befehl wurde in der " + runvbsPfad + " hinterlegt [OK]")


                End If
                Status(vbNewLine)
            Catch ex As Exception
                If Err.Number = 5 Then
                    Status("Fehler: Der Zugriff auf die run.vbs wurde verweigert, bitte überprüfen Sie, ob Sie ausreichende Rechte haben oder kontaktieren Sie Nordhafen IT !")
                    ret = True

                Else
                    Status("Unerwateter Fehler: " & Err.Number & ex.Message & ex.StackTrace.ToString)

                    Status("Es ist ein unerwateter Fehler aufgetreten. Bitte kontaktieren Sie Nordhafen IT !")
                    ret = True

                End If

            End Try

        Next

        '---------------------------------------------------------------------------------
        ' Laufwerk von swhandelj endet
        '---------------------------------------------------------------------------------

        If ret = False Then
            Status("=====================================================================")
            Status("                    Umstellung erfolgreich beendet")
            Status("=====================================================================")
            StatusBox.BackColor = Color.LightGreen

            Status("=====================================================================")
            Status(" Das Tool wird in 15 Sekunden automatisch geschlossen ! ")
            Status("=====================================================================")


            ' The success log gets "OK" in its file name. It holds the StatusBox text up to this
            ' call, so later messages are not in the file.
            WriteLogFile(StatusBox.Text, False)

            ' 15000 ms matches the announced 15 seconds; Timer1_Tick then closes the form.
            Timer1.Interval = 15000
            Timer1.Start()

        Else

            Status("=====================================================================")
            Status("                    Umstellung war nicht erfolgreich !")
            Status("=====================================================================")

            StatusBox.BackColor = Color.LightCoral

            ' On failure no timer starts, and the form stays open so the user can read StatusBox.
            WriteLogFile(StatusBox.Text, True)

        End If

    End Sub

    ''' <summary>
    ''' Stopping first keeps the handler from running a second time while the form closes.
    ''' </summary>
    Public Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        Timer1.Stop()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Reruns only the local pass; the service is neither stopped nor started.
    ''' </summary>
    Private Sub btnUmstellungStarten_Click(sender As Object, e As EventArgs) Handles btnUmstellungStarten.Click


        StartUmstellungLocal()


    End Sub

    ''' <summary>
    ''' Scans all installed services and reports whether any display name equals SWServiceWrapper;
    ''' with no As clause, the Boolean comes back typed as Object.
    ''' </summary>
    Function SWServiceWrapperVorhanden()

        Dim deinDienst As ServiceController

        Dim swvorhanden As Boolean = False

        For Each deinDienst In ServiceController.GetServices()

            If deinDienst.DisplayName = "SWServiceWrapper" Then
                swvorhanden = True


            End If
        Next

        Return swvorhanden

    End Function

    ''' <summary>
    ''' Returns False when the file does not exist or its attributes cannot be read or set, and True
    ''' otherwise, including when the file was not read-only.
    ''' </summary>
    Public Function RemoveWriteProtection(ByVal sFile As String) As Boolean
        Dim bReturn As Boolean = True
        If Not System.IO.File.Exists(sFile) Then
            bReturn = False
        Else

            Dim datei As FileInfo = New FileInfo(sFile)


            Try
                ' The And yields either the ReadOnly flag or zero, which If converts to a Boolean.
                If (datei.Attributes And FileAttributes.ReadOnly) Then
                    Status("Schreibschutz-Attribut entfernt")

                    ' Xor flips the bit, and it runs only when the bit is set, so it clears
                    ' ReadOnly and leaves the other attributes as they are.
                    datei.Attributes = datei.Attributes Xor FileAttributes.ReadOnly
                End If


            Catch
                Status("Fehler beim Lesen/Setzen der Datei-Attribute")

                bReturn = False
            End Try

            datei = Nothing
        End If

        Return bReturn
    End Function


    ''' <summary>
    ''' Checks C, D, E, F, G and then A, and each match overwrites the last, so the last match wins.
    ''' With the folder on both C and E, E is returned, and A beats all others. Returns Nothing when
    ''' no drive has the folder; callers rely on the trailing backslash.
    ''' </summary>
    Function getswhandeljpfad()
        Dim strPfad As String = Nothing

        If My.Computer.FileSystem.DirectoryExists("C:\swhandelj\") Then
            strPfad = "C:\swhandelj\"
        End If
        If My.Computer.FileSystem.DirectoryExists("D:\swhandelj\") Then
            strPfad = "D:\swhandelj\"

        End If


        If My.Computer.FileSystem.DirectoryExists("E:\swhandelj\") Then
            strPfad = "E:\swhandelj\"


        End If

        If My.Computer.FileSystem.DirectoryExists("F:\swhandelj\") Then
            strPfad = "F:\swhandelj\"


        End If
        If My.Computer.FileSystem.DirectoryExists("G:\swhandelj\") Then
            strPfad = "G:\swhandelj\"


        End If
        If My.Computer.FileSystem.DirectoryExists("A:\swhandelj\") Then
            strPfad = "A:\swhandelj\"


        End If

        Return strPfad

    End Function

    ''' <summary>
    ''' Same last-match-wins drive order as getswhandeljpfad, for the service wrapper conf folder.
    ''' </summary>
    Function GetSWServiceWrapperPfad()
        Dim strPfad As String = Nothing

        If My.Computer.FileSystem.DirectoryExists("C:\swcjava\klassen\servicewrapper\conf\") Then
            strPfad = "C:\swcjava\klassen\servicewrapper\conf\"
        End If
        If My.Computer.FileSystem.DirectoryExists("D:\swcjava\klassen\servicewrapper\conf\") Then
            strPfad = "D:\swcjava\klassen\servicewrapper\conf\"

        End If


        If My.Computer.FileSystem.DirectoryExists("E:\swcjava\klassen\servicewrapper\conf\") Then
            strPfad = "E:\swcjava\klassen\servicewrapper\conf\"


        End If

        If My.Computer.FileSystem.DirectoryExists("F:\swcjava\klassen\servicewrapper\conf\") Then
            strPfad = "F:\swcjava\klassen\servicewrapper\conf\"


        End If
        If My.Computer.FileSystem.DirectoryExists("G:\swcjava\klassen\servicewrapper\conf\") Then
            strPfad = "G:\swcjava\klassen\servicewrapper\conf\"


        End If
        If My.Computer.FileSystem.DirectoryExists("A:\swcjava\klassen\servicewrapper\conf\") Then
            strPfad = "A:\swcjava\klassen\servicewrapper\conf\"


        End If

        Return strPfad

    End Function


    ''' <summary>
    ''' Appends strLogname, prefixed with date and time, to a file named after the result, the
    ''' computer and the day. The file goes to the server share from gibIPAdresseServer, whose
    ''' folder is created if needed, with C:\temp\ as the fallback.
    ''' </summary>
    Sub WriteLogFile(ByVal strLogname As String, ByVal ErrorFlag As Boolean)

        Dim DateNow As DateTime
        DateNow = DateTime.Now

        Dim Ci As CultureInfo
        ' The de-DE "d" format puts the day first with dots, for both the file name and the line
        ' prefix.
        Ci = New CultureInfo("de-DE")

        Dim strErg As String


        ' strErg and the date together make up the file name, and WriteAllText appends, so runs on
        ' one computer with the same result on the same day share one file.
        If ErrorFlag = True Then
            strErg = "Fehler"
        Else
            strErg = "OK"
        End If

        Dim strdatasrv As String
        ' Builds a UNC share path on the server named in swhandelj.ini.
        strdatasrv = "\\" & gibIPAdresseServer() & "\swupdate\protokolle\"

        If My.Computer.FileSystem.DirectoryExists(strdatasrv) Then
            strdatasrv = strdatasrv

        Else
            Try
                Status("Protokollordner wird angelegt ....")


                Directory.CreateDirectory(strdatasrv)
                strdatasrv = strdatasrv + "\"

            Catch ex As Exception

                Status("Protokollordner konnte nicht angelegt werden !")

                ' Used when creating the share folder throws; an exception from this
                ' CreateDirectory is not caught in this method.
                strdatasrv = "C:\temp\"
                Directory.CreateDirectory(strdatasrv)

                Status("Es wird versucht unter C:\temp\ das Protokoll abzustellen")

            End Try

        End If

        'Datei wird erstellt
        My.Computer.FileSystem.WriteAllText(strdatasrv + "SWNoverifyUmstellung_" + strErg + "_" + My.Computer.Name + "_" + DateNow.ToString("d", Ci) + ".txt", DateNow.ToString("d", Ci) + " " + (Format(Now(), "HH:mm:ss")) + ":" + strLogname + vbNewLine, True)
        Status("Ein Protokoll wurde unter:" + strdatasrv + "erstellt.")

    End Sub

    ''' <summary>
    ''' Prefers the ini on D: and otherwise uses the one on C:. It reads the second line and cuts
    ''' out the host between the first "//" and the last "/". A missing file, fewer than two lines
    ''' or a line on which Middle throws all return Nothing.
    ''' </summary>
    Function gibIPAdresseServer()

        Dim addr As Object
        Dim strPfad As String

        Try
            If My.Computer.FileSystem.FileExists("D:\swhandelj\swhandelj.ini") Then
                strPfad = "D:\swhandelj\swhandelj.ini"
            Else
                strPfad = "C:\swhandelj\swhandelj.ini"

            End If


            Dim lines() As String = File.ReadAllLines(strPfad)

            addr = Middle(lines(1), "//", "/", 2)


        Catch

            Return Nothing

        End Try

        Return addr

    End Function


    ''' <summary>
    ''' Returns the text that starts AnzStartchar characters after the first startchar and ends
    ''' before the last endchar. For "ab//host/path" with "//", "/" and 2: IndexOf gives 2, so
    ''' startPos is 4; LastIndexOf gives 8; Substring(4, 4) is "host". When endchar is missing or
    ''' lies before startPos, the length is negative and Substring throws.
    ''' </summary>
    Public Shared Function Middle(ByVal str As String, ByVal startchar As String, ByVal endchar As String, ByVal AnzStartchar As Integer) As String
        Dim startPos As Integer = str.IndexOf(startchar) + AnzStartchar
        Dim endPos As Integer = str.LastIndexOf(endchar)

        Return str.Substring(startPos, endPos - startPos)

    End Function

    ''' <summary>
    ''' Fills TreeView1 with one node per domain seen by the WinNT provider and, under each, one
    ''' node per child of schema class Computer. Any error only shows a message box, and each click
    ''' adds the nodes again without clearing the tree.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        'Variablen anlegen
        Dim pc As DirectoryServices.DirectoryEntry
        Dim domain As DirectoryServices.DirectoryEntry
        Dim computer As DirectoryServices.DirectoryEntry

        Dim SchemaClassName As String
        Dim RootNode As TreeNode

        'Objekt deklariern
        pc = New DirectoryServices.DirectoryEntry
        Try
            'Pfad festlegen
            pc.Path = "WinNT:"
            For Each domain In pc.Children

                'Name des Objektes in SchemaClassName speichern
                SchemaClassName = domain.SchemaClassName
                Select Case SchemaClassName

                    Case "Domain"

                        'Computer der Domain in die Netzwerkumgebung aufnehmen.

                        RootNode = New TreeNode(domain.Name)
                        TreeView1.Nodes.AddRange(New TreeNode() {RootNode})

                        computer = New DirectoryServices.DirectoryEntry
                        ' Binds to the domain by name; children of classes other than Computer are
                        ' skipped by the Select below.
                        computer.Path = "WinNT://" & domain.Name
                        For Each computer In computer.Children
                            ' The node is created before the class check and is simply dropped
                            ' when the child is not a computer.
                            Dim RootNodecpu As TreeNode = New TreeNode(computer.Name)
                            SchemaClassName = computer.SchemaClassName
                            Select Case SchemaClassName
                                Case "Computer"
                                    RootNode.Nodes.Add(RootNodecpu)
                                    Exit Select
                                Case Else
                                    Continue For

                            End Select

                        Next

                End Select
            Next
        Catch excpt As Exception
            MsgBox("Error")
        Finally
            pc = Nothing


        End Try

    End Sub


End Class
