''' <summary>
''' Drives the updater's main form through xUnit tests against a throwaway SQLite database. Each
''' test builds a fresh database from schema.sql plus its own SQL, then points an INI at it and
''' presses the structure button. A timer closes any message box the form raises, so the tests don't
''' hang. Results are read from the status box or by querying the database directly. Nou_Codi needs
''' the form's connection opened with ObrirAcc before it and closed with TancarAcc after.
''' </summary>
Public Class F_PrincipalTests

    <Fact>
    Public Sub ShowsTheWindowWithItsTitleAndIcon()
        Using Principal As New F_Principal
            Principal.Show()
            Assert.True(Principal.Visible)
            Assert.Equal("PiJkW.net Updater 1.02", Principal.Text)
            Assert.Equal(New System.Drawing.Size(16, 16), Principal.Icon.Size)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateSetsTheVersionAndLowersTheUsersAboveIt()
        Dim Ini = NewIni("INSERT INTO PIJKW_VERSIO VALUES (1.01); INSERT INTO PIJKW_USERS VALUES (1.0), (1.01), (1.05);")
        Dim Status = Update(Ini)
        Assert.Equal("Actualitzant estructura..." & vbCrLf & "Estructura actualitzada..." & vbCrLf, Status)
        Assert.Equal("1.02", Query(Ini, "SELECT VERSIO FROM PIJKW_VERSIO"))
        ' Before the update the version is 1.01. Only the 1.05 user row changes, and it becomes
        ' 1.01, while 1.0 and 1.01 stay as they were; ORDER BY rowid keeps insertion order.
        Assert.Equal("1.0 1.01 1.01", Query(Ini, "SELECT group_concat(VERSIO, ' ') FROM (SELECT VERSIO FROM PIJKW_USERS ORDER BY rowid)"))
    End Sub

    <Fact>
    Public Sub UpdateLogsAMissingIni()
        ' The file name is random and the file is never created, so reading the INI fails before
        ' any update runs.
        Dim Status = Update(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))
        Assert.StartsWith("Actualitzant estructura..." & vbCrLf & "Error: " & vbCrLf, Status)
        Assert.DoesNotContain("Estructura actualitzada...", Status)
    End Sub

    <Fact>
    Public Sub UpdateLogsAFailingUpdateAndRunsTheOther()
        ' Dropping PIJKW_USERS makes that update fail while the version update still succeeds, so
        ' one failure must not stop the other.
        Dim Ini = NewIni("INSERT INTO PIJKW_VERSIO VALUES (1.01); DROP TABLE PIJKW_USERS;")
        Dim Status = Update(Ini)
        Assert.Contains("Error: " & vbCrLf & "SQLite Error 1: 'no such table: PIJKW_USERS'.", Status)
        Assert.EndsWith("Estructura actualitzada..." & vbCrLf, Status)
        Assert.Equal("1.02", Query(Ini, "SELECT VERSIO FROM PIJKW_VERSIO"))
    End Sub

    <Fact>
    Public Sub Nou_CodiGivesTheLowestFreeCodeAndMinusOneForAnUnknownTable()
        ' Codes 1, 2 and 4 are taken, so the lowest free code is 3, padded to ten digits.
        Dim Ini = NewIni("INSERT INTO COMPTES_BANC VALUES ('0000000001'), ('0000000002'), ('0000000004');")
        Using Principal As New F_Principal
            Principal.Show()
            Update(Principal, Ini)
            Principal.ObrirAcc()
            Assert.Equal("0000000003", Principal.Nou_Codi("COMPTES_BANC"))
            Dim Codi As Object = Nothing
            ' For an unknown table Nou_Codi shows a message box, hence CloseBox, and returns -1.
            CloseBox(Principal, Sub() Codi = Principal.Nou_Codi("CAP_TAULA"))
            Assert.Equal(-1, Codi)
            Principal.TancarAcc()
        End Using
    End Sub

    <Fact>
    Public Sub IBAN_ESAlwaysGivesTwoCheckDigits()
        Using Principal As New F_Principal
            Assert.Equal("ES9121000418450200051332", Principal.IBAN_ES("21000418450200051332"))
            ' This account's check digits come out below ten, so the leading zero must be kept for
            ' the result to stay 24 characters long.
            Assert.Equal("ES0600000000000000000010", Principal.IBAN_ES("00000000000000000010"))
        End Using
    End Sub

    ' Makes a database from the stand-in's schema, runs Sql on it, and writes an INI whose first line names it.
    Private Function NewIni(Sql As String) As String
        Dim Folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Folder)
        Dim Ini = Path.Combine(Folder, "bbdd.ini")
        File.WriteAllText(Ini, Path.Combine(Folder, "bbdd.db") & vbCrLf)
        ' The schema and the test's SQL run as one batch; the scalar that Query returns is ignored
        ' here.
        Query(Ini, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")) & Sql)
        Return Ini
    End Function

    Private Function Query(Ini As String, Sql As String) As String
        ' The database path comes from the INI's first line, so queries hit the same file the form
        ' uses.
        Using Connexio As New SqliteConnection("Data Source=" & File.ReadAllLines(Ini)(0))
            Connexio.Open()
            Using Comanda = Connexio.CreateCommand()
                Comanda.CommandText = Sql
                ' InvariantCulture keeps numbers such as 1.02 written with a dot whatever the
                ' machine's locale is.
                Return Convert.ToString(Comanda.ExecuteScalar(), Globalization.CultureInfo.InvariantCulture)
            End Using
        End Using
    End Function

    Private Function Update(Ini As String) As String
        Using Principal As New F_Principal
            Principal.Show()
            Return Update(Principal, Ini)
        End Using
    End Function

    ' Types the INI's path, presses the button and closes the box that follows; returns the status box.
    Private Function Update(Principal As F_Principal, Ini As String) As String
        Principal.TXT_INI.Text = Ini
        CloseBox(Principal, Sub() Principal.B_ESTRUCTURA.PerformClick())
        ' The button must be enabled again once the click's work has ended.
        Assert.True(Principal.B_ESTRUCTURA.Enabled)
        Return Principal.TXT_STATUS.Text
    End Function

    ' Runs Job while a timer closes the message box that it opens, as Mono shows it, in a form of its
    ' own; fails when no box opens.
    Private Sub CloseBox(Principal As F_Principal, Job As Action)
        Dim Closed As Boolean
        ' Job runs on this same thread, so the timer only ticks while the message box's own loop
        ' is pumping messages.
        Using Closer As New Timer With {.Interval = 100}
            AddHandler Closer.Tick, Sub()
                                        For Each Box In Application.OpenForms.OfType(Of Form).Where(Function(F) F IsNot Principal).ToList()
                                            Box.Close()
                                            Closed = True
                                        Next
                                    End Sub
            Closer.Start()
            Job()
        End Using
        Assert.True(Closed)
    End Sub

End Class
