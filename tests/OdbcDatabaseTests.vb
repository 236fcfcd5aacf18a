Imports System.Data.Odbc

' The database members against a SQLite file made from src/schema.sql, handed in through
' OdbcDatabase.Connection as the program's OpenConnection keeps a connection that is open.
Public Class OdbcDatabaseTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own database file under the temp folder, so tests never share
    ''' rows.
    ''' </summary>
    Private ReadOnly file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".db")
    Private ReadOnly database As New OdbcDatabase()

    Public Sub New()
        ' Opened before the schema runs; Dispose closes it.
        database.Connection = New OdbcConnection("Driver={SQLite3};Database=" & file)
        database.Connection.Open()
        ' Splitting on ';' runs one statement per command, and the blank piece after the final
        ' semicolon is skipped.
        For Each statement As String In IO.File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")).Split(";"c)
            If statement.Trim().Length > 0 Then Execute(statement)
        Next
        ' Row id 5 stores blokkade as 1, which must read back as True, and a fractional leenbedrag
        ' to check decimal mapping.
        Execute("INSERT INTO aanvraag (id, omschrijving, status, leenbedrag, blokkade, aantalKinderen) VALUES (?, ?, ?, ?, ?, ?)", 5, "Lening Jansen", 3, 12500.5, 1, 2)
        ' Person, address, link and file rows all use key 11, while key 12 is left without rows
        ' for the Nothing cases.
        Execute("INSERT INTO persoon VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", 11, "M", "J.", "ir.", "Jan", "van", "Dijk", "123456782", "1970-05-01", "gehuwd")
        Execute("INSERT INTO adres VALUES (?, ?, ?, ?, ?)", 11, "Dorpsstraat", "12a", "1234 AB", "Utrecht")
        Execute("INSERT INTO link VALUES (?, ?, ?)", 11, "https://example.org/id", "website")
        Execute("INSERT INTO bestand VALUES (?, ?, ?)", 11, "paspoort.pdf", "identiteit")
    End Sub

    Private Sub Execute(ByVal sql As String, ByVal ParamArray values As Object())
        Using command As New OdbcCommand(sql, database.Connection)
            For Each value As Object In values
                ' ODBC binds parameters by position to each ?, so the @p names only need to differ
                ' and values go in the order given.
                command.Parameters.AddWithValue("@p" & command.Parameters.Count, value)
            Next
            command.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The connection is closed first so the file is released before it is deleted.
        database.Connection.Close()
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub DossierSummaryAndLoanApplicationComeFromTheApplicationRow()
        Assert.Equal("Lening Jansen", database.LoadDossierSummary(5).omschrijving)

        ' Here 21 fills eersteAanvrager and the applicant list, 31 fills correspondentieadres and
        ' 41 fills bestaandePropositie, while 0 in the third place leaves the list at one entry.
        Dim loan As LoanApplication = database.LoadLoanApplication(5, 21, 0, 31, 41)
        Assert.Equal("Lening Jansen", loan.omschrijving)
        Assert.Equal(3, loan.status.Id)
        Assert.Equal(12500.5D, loan.leenbedrag)
        Assert.True(loan.blokkade)
        Assert.Equal(2, loan.aantalKinderen)
        ' artikel is expected to stay Nothing for this row.
        Assert.Null(loan.artikel)
        Assert.Equal(21, loan.eersteAanvrager.Id)
        Assert.Equal({21}, loan.aanvragersParticulier.Select(Function(a) a.Id))
        Assert.Equal(31, loan.correspondentieadres.Id)
        Assert.Equal(41, loan.bestaandePropositie.Id)

        ' A non-zero third argument, 22, adds a second applicant after the first.
        Assert.Equal({21, 22}, database.LoadLoanApplication(5, 21, 22, 31, 41).aanvragersParticulier.Select(Function(a) a.Id))
    End Sub

    <Fact>
    Public Sub PersonAndAddressAreMapped()
        Dim person As PersonDetails = database.LoadPersonDetails(11)
        ' All nine person columns are compared in one array, including the date kept as text.
        Assert.Equal({"M", "J.", "ir.", "Jan", "van", "Dijk", "123456782", "1970-05-01", "gehuwd"},
                     {person.geslacht, person.initialen, person.titel, person.voornaam, person.tussenvoegsel, person.achternaam, person.SocialSecurityNumber, person.geboortedatum, person.burgerlijkestaat})

        Dim address As Address = database.LoadAddress(11)
        Assert.Equal({"Dorpsstraat", "12a", "1234 AB", "Utrecht"}, {address.straat, address.huisnummer, address.postcode, address.woonplaats})
    End Sub

    <Fact>
    Public Sub LinkAndFileAreMappedAndNothingWithoutARow()
        Dim link As NameKindPair = database.LoadLink(11)
        ' link.Name and link.type map the link row's two text columns.
        Assert.Equal({"https://example.org/id", "website"}, {link.Name, link.type})
        Dim filePayload As FilePayload = database.LoadFile(11)
        Assert.Equal({"paspoort.pdf", "identiteit"}, {filePayload.naam, filePayload.type})

        ' Key 12 has no rows, so both loads must give Nothing instead of throwing.
        Assert.Null(database.LoadLink(12))
        Assert.Null(database.LoadFile(12))
    End Sub
End Class
