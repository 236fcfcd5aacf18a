Imports System.Data.Odbc
Imports System.Globalization
Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' Wraps one shared OdbcConnection that each public method opens on demand through OpenConnection.
''' Only InsertStatusLog closes it when done; the other methods leave it open for the next call.
''' </summary>
Public NotInheritable Class OdbcDatabase
#Region "Variables"
    ''' <summary>
    ''' Shared by every method. OpenConnection reuses it while it is open, so consecutive calls run
    ''' on one session.
    ''' </summary>
    Public Connection As New OdbcConnection
    Private dbException As Exception = New Exception
    Private Instantie_Primair As Integer
    Private Instantie_Secundair As Integer
    ''' <summary>
    ''' When True, OpenConnection switches ServerMode to its alternative value.
    ''' </summary>
    Private proefFase As Boolean
#End Region
#Region "Constructor"
    ''' <summary>
    ''' Settings come from an INI file on the drive of the application's base directory, taken as
    ''' its first two characters (for example "C:") and followed by a pooled file name. CInt throws
    ''' if a value read is not numeric.
    ''' </summary>
    Public Sub New()
        Instantie_Primair = CInt(IniSettings.ReadSetting(System.AppDomain.CurrentDomain.BaseDirectory.Substring(0, 2) & StringPool.GetString(-1662328998), StringPool.GetString(-1662328921), StringPool.GetString(-1662328910), StringPool.GetString(-1662330257)))
        Instantie_Secundair = CInt(IniSettings.ReadSetting(System.AppDomain.CurrentDomain.BaseDirectory.Substring(0, 2) & StringPool.GetString(-1662328998), StringPool.GetString(-1662328921), StringPool.GetString(-1662328929), StringPool.GetString(-1662330257)))

        ' proefFase is True only when the value read equals the pooled string that also serves as
        ' the default for the two integers above.
        proefFase = (IniSettings.ReadSetting(System.AppDomain.CurrentDomain.BaseDirectory.Substring(0, 2) & StringPool.GetString(-1662328859), StringPool.GetString(-1662328882), StringPool.GetString(-1662328895), StringPool.GetString(-1662334744)) = StringPool.GetString(-1662330257))
    End Sub
#End Region
#Region "Private methodes"
    ''' <summary>
    ''' Returns True at once when the connection is already open. Otherwise it builds the connection
    ''' string and tries Open until it succeeds or nine attempts have failed, with no pause between
    ''' them. RetryCount runs 0 to 8 before each increment, which gives nine tries.
    ''' </summary>
    Private Function OpenConnection() As Boolean
        ' Str(6) gives " 6", with a leading space for the sign, so Trim leaves "6" between the two
        ' pooled parts.
        Dim Instantie As String = StringPool.GetString(-1662329810) & Trim(Str(6)) & StringPool.GetString(-1662329818)
        Dim ServerMode As String = StringPool.GetString(-1662329796)
        Dim Connected As Boolean = False
        Dim RetryCount As Integer
        Dim ConnErr As String = String.Empty
        If Connection.State <> ConnectionState.Open Then
            ' The alternative ServerMode is the same pooled string used below as the default
            ' server name.
            If proefFase Then ServerMode = StringPool.GetString(-1662329806)
            Dim Server As String = IniSettings.ReadSetting(System.AppDomain.CurrentDomain.BaseDirectory.Substring(0, 2) & StringPool.GetString(-1662328859), StringPool.GetString(-1662328882), StringPool.GetString(-1662329847), StringPool.GetString(-1662329806))
            ' The connection string is rebuilt on every open, so a changed server name in the INI
            ' file takes effect on the next open.
            Connection.ConnectionString = StringPool.GetString(-1662329825) + Server + StringPool.GetString(-1662329838) + ServerMode + StringPool.GetString(-1662329754) + Instantie + StringPool.GetString(-1662330382)

            While RetryCount <= 8 And Connected = False
                RetryCount = RetryCount + 1
                Try
                    Connection.Open()
                    Connected = True
                Catch ex As Exception
                    ConnErr = StringPool.GetString(-1662329734) + ex.Message
                    Connected = False
                End Try
            End While
        Else
            Connected = True
        End If

        Return Connected
    End Function

    ''' <summary>
    ''' Starts from defaultValue and replaces it only with a non-null value from column 0 of a query
    ''' built from the lower-cased section and key, spliced into the SQL text. If the connection
    ''' cannot open, defaultValue is returned unchanged. There is no Try, so a query error reaches
    ''' the caller.
    ''' </summary>
    Private Function ReadSettingValue(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
        Dim value As String = defaultValue
        If OpenConnection() Then
            Dim sql As String = StringPool.GetString(-1662328056) & section.ToLower() & StringPool.GetString(-1662327986) & key.ToLower() & StringPool.GetString(-1662325586)
            Dim reader As OdbcDataReader
            Dim command As New OdbcCommand(sql, Connection)
            reader = command.ExecuteReader()
            If reader.HasRows Then
                If Not IsDBNull(reader.GetValue(0)) Then
                    value = CStr(reader.GetValue(0))
                End If
            End If
            reader.Close()
        End If
        Return value
    End Function

    ''' <summary>
    ''' Looks up a status id for id and, only when it is above 0, inserts text against it. A missing
    ''' row, a DBNull or a zero leaves statusId at 0 and writes nothing.
    ''' </summary>
    Private Function AddLogEntry(ByVal id As Long, ByVal text As String) As Boolean
        Dim result As Boolean
        Dim sql As String
        Dim reader As OdbcDataReader
        Dim statusId As Long
        If OpenConnection() Then
            sql = StringPool.GetString(-1662327983) & id.ToString() & StringPool.GetString(-1662327835)
            Dim command As New OdbcCommand(sql, Connection)
            reader = command.ExecuteReader()
            If reader.HasRows Then
                If Not IsDBNull(reader.GetValue(0)) Then statusId = CLng(reader.GetValue(0))
            End If
            reader.Close()
            If statusId > 0 Then
                sql = StringPool.GetString(-1662327846)
                ' The same command is reused: CommandText is swapped and the parameters are
                ' cleared before the two values are added. ODBC binds them by position, so they
                ' must be added in the order of the ? markers.
                command.CommandText = sql
                command.Parameters.Clear()
                command.Parameters.AddWithValue(StringPool.GetString(-1662324899), statusId)
                command.Parameters.AddWithValue(StringPool.GetString(-1662324750), text)
                command.ExecuteNonQuery()
            End If
        End If
        Return result
    End Function

    ' Fills the public fields of target from the columns of the same names in the first row that
    ' sql gives for id, and tells whether there was a row. A field of a class type gets a new
    ' instance of that class that carries the column's value as its Id.
    Private Function FillFromRow(ByVal sql As String, ByVal id As Long, ByVal target As Object) As Boolean
        ' When the connection cannot open, the table stays empty and the method returns False,
        ' just as when no row matches.
        Dim table As New DataTable()
        If OpenConnection() Then
            Dim command As New OdbcCommand(sql, Connection)
            ' ODBC matches parameters by position, not by name, so "@id" simply fills the single ?
            ' marker.
            command.Parameters.AddWithValue("@id", id)
            Dim adapter As New OdbcDataAdapter(command)
            adapter.Fill(table)
            command.Dispose()
        End If
        If table.Rows.Count = 0 Then Return False
        For Each column As DataColumn In table.Columns
            ' Matching ignores case and needs a public instance field. This is why callers alias
            ' columns, for example bsn AS SocialSecurityNumber. Columns with no matching field are
            ' skipped.
            Dim field As FieldInfo = target.GetType().GetField(column.ColumnName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            ' Only row 0 is read; any further rows are ignored.
            Dim value As Object = table.Rows(0)(column)
            If field IsNot Nothing AndAlso Not IsDBNull(value) Then
                If field.FieldType Is GetType(String) OrElse field.FieldType.IsValueType Then
                    ' Invariant culture keeps the conversion independent of the machine's locale.
                    ' A date column stored into a String field becomes invariant text, and a value
                    ' that cannot be converted throws.
                    field.SetValue(target, Convert.ChangeType(value, field.FieldType, CultureInfo.InvariantCulture))
                Else
                    ' Other field types need a public parameterless constructor and an Id member.
                    ' Id is set late-bound, so a type without it fails at run time. CInt rounds
                    ' halves to even, so 2.5 gives 2 and 3.5 gives 4.
                    Dim reference As Object = Activator.CreateInstance(field.FieldType)
                    reference.Id = CInt(value)
                    field.SetValue(target, reference)
                End If
            End If
        Next
        Return True
    End Function
#End Region

#Region "Public methodes"
    Public Sub CloseConnection()
        ' Compares the state's name as text, so the connection is closed and disposed only when
        ' that name matches the pooled string exactly.
        If Connection.State.ToString = StringPool.GetString(-1662329776) Then
            Connection.Close()
            Connection.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Reads one row for id and tries a first column, then a second. Each value has every match of
    ''' a pooled pattern removed, gets a pooled prefix when 9 characters remain, and is accepted
    ''' only at exactly 10 characters. A value left at 11 characters is rejected at both steps.
    ''' </summary>
    Public Function LoadPersonName(ByVal id As Long) As AnswerPayload
        Dim result As New AnswerPayload()
        Dim sql As String
        Dim adapter As OdbcDataAdapter
        Dim rowCount As Long
        Dim ds As New DataSet()
        If OpenConnection() Then
            sql = StringPool.GetString(-1662331673) & id.ToString()
            adapter = New OdbcDataAdapter(sql, Connection)
            adapter.Fill(ds, StringPool.GetString(-1662331572))
            rowCount = ds.Tables(StringPool.GetString(-1662331572)).Rows.Count
            If rowCount > 0 Then
                Dim value As String
                If Not IsDBNull(ds.Tables(StringPool.GetString(-1662331572)).Rows(0)(StringPool.GetString(-1662331559))) Then
                    value = Regex.Replace(CStr(ds.Tables(StringPool.GetString(-1662331572)).Rows(0)(StringPool.GetString(-1662331559))), StringPool.GetString(-1662331482), String.Empty)
                    If value.Length = 9 Then value = StringPool.GetString(-1662334744) & value
                    If value.Length = 10 Then
                        result.naam = value
                        result.type = StringPool.GetString(-1662331462)
                    End If
                End If
                ' The second column is tried only when the first set no naam, so the first column
                ' wins when both qualify.
                If result.naam Is Nothing Then
                    If Not IsDBNull(ds.Tables(StringPool.GetString(-1662331572)).Rows(0)(StringPool.GetString(-1662331507))) Then
                        value = Regex.Replace(CStr(ds.Tables(StringPool.GetString(-1662331572)).Rows(0)(StringPool.GetString(-1662331507))), StringPool.GetString(-1662331482), String.Empty)
                        If value.Length = 9 Then value = StringPool.GetString(-1662334744) & value
                        If value.Length = 10 Then
                            result.naam = value
                            result.type = StringPool.GetString(-1662331462)
                        End If
                    End If
                End If
            End If
        End If
        ' type is always set together with naam, so a Nothing type means no column qualified. The
        ' caller then gets Nothing rather than an empty payload.
        If result.type Is Nothing Then result = Nothing
        Return result
    End Function

    ''' <summary>
    ''' Reads up to two rows: the first fills the person fields and the second the partner fields,
    ''' so the query's row order decides who counts as partner. Column 3 is not read. Every
    ''' exception is caught and ignored, so a failure returns the record with only the fields set
    ''' before it, the rest empty or DateTime.MinValue.
    ''' </summary>
    Public Function LoadCustomerRecord(ByVal id As Long) As CustomerRecord
        Dim sql As String
        Dim reader As OdbcDataReader
        Dim record As New CustomerRecord()
        If OpenConnection() Then
            Try
                sql = StringPool.GetString(-1662326775) & id.ToString() & StringPool.GetString(-1662326520)
                Dim command As New OdbcCommand(sql, Connection)
                reader = command.ExecuteReader()
                If reader.HasRows Then
                    If reader.Read() Then
                        If Not IsDBNull(reader.GetValue(0)) Then record._lastName = CStr(reader.GetValue(0))
                        If Not IsDBNull(reader.GetValue(1)) Then record._birthDate = CDate(reader.GetValue(1))
                        If Not IsDBNull(reader.GetValue(2)) Then record._primaryText = CStr(reader.GetValue(2))
                        If Not IsDBNull(reader.GetValue(4)) Then record._personId = CLng(reader.GetValue(4))
                        If Not IsDBNull(reader.GetValue(5)) Then record._note = CStr(reader.GetValue(5))
                    End If
                    If reader.Read() Then
                        If Not IsDBNull(reader.GetValue(0)) Then record._partnerLastName = CStr(reader.GetValue(0))
                        If Not IsDBNull(reader.GetValue(1)) Then record._partnerBirthDate = CDate(reader.GetValue(1))
                        If Not IsDBNull(reader.GetValue(4)) Then record._partnerPersonId = CLng(reader.GetValue(4))
                    End If
                End If
                reader.Close()
                command.Dispose()
            Catch ex As Exception
            End Try
        End If
        Return record
    End Function

    ''' <summary>
    ''' Returns an empty string when the connection cannot open, no row comes back or the value is
    ''' DBNull. There is no Try, so a query error reaches the caller.
    ''' </summary>
    Public Function LoadStringValue(ByVal id As Long) As String
        Dim value As String = String.Empty
        If OpenConnection() Then
            Dim sql As String = StringPool.GetString(-1662326402) & id.ToString()
            Dim reader As OdbcDataReader
            Dim command As New OdbcCommand(sql, Connection)
            reader = command.ExecuteReader()
            If reader.HasRows Then
                If Not IsDBNull(reader.GetValue(0)) Then value = CStr(reader.GetValue(0))
            End If
            reader.Close()
        End If
        Return value
    End Function

    ''' <summary>
    ''' Reads a status id and an optional previous id for id, then inserts a row with the fixed
    ''' values 1, 0 and 4, the current local time, the previous id (0 when DBNull) and a pooled user
    ''' name. Nothing is inserted when there is no row or the status id is DBNull.
    ''' </summary>
    Public Sub InsertStatusLog(ByVal id As Long)
        Dim sql As String
        Dim reader As OdbcDataReader
        Dim userName As String = StringPool.GetString(-1662326307)
        Dim statusId As Long
        Dim previousId As Long = 0
        If OpenConnection() Then
            Try
                Dim command As New OdbcCommand(String.Empty, Connection)
                sql = StringPool.GetString(-1662325227) & id.ToString()
                command.CommandText = sql
                reader = command.ExecuteReader()
                If reader.HasRows Then
                    reader.Read()
                    If Not IsDBNull(reader.GetValue(0)) Then
                        statusId = CLng(reader.GetValue(0))
                        If Not IsDBNull(reader.GetValue(1)) Then previousId = CLng(reader.GetValue(1))
                        ' The reader is closed before the same command runs the insert on this
                        ' connection.
                        reader.Close()
                        sql = StringPool.GetString(-1662325051)
                        command.CommandText = sql
                        command.Parameters.Clear()
                        ' The seven values are added in the order of the ? markers, since ODBC
                        ' binds them by position.
                        command.Parameters.AddWithValue(StringPool.GetString(-1662324899), statusId)
                        command.Parameters.AddWithValue(StringPool.GetString(-1662324828), 1)
                        command.Parameters.AddWithValue(StringPool.GetString(-1662324810), 0)
                        command.Parameters.AddWithValue(StringPool.GetString(-1662324860), 4)
                        command.Parameters.AddWithValue(StringPool.GetString(-1662324840), Now)
                        command.Parameters.AddWithValue(StringPool.GetString(-1662324762), previousId)
                        command.Parameters.AddWithValue(StringPool.GetString(-1662324750), userName)
                        command.ExecuteNonQuery()
                    End If
                End If
                command.Dispose()
            Catch ex As Exception
                ' Errors are shown in a message box instead of being raised, so the caller cannot
                ' tell that the insert failed.
                MsgBox(ex.Message)
            End Try
            ' Unlike the other methods, this one closes and disposes the shared connection when it
            ' is done.
            CloseConnection()
        End If
    End Sub

    ''' <summary>
    ''' Queries tableName with key spliced into the SQL text; a DBNull key is first replaced by a
    ''' pooled string. If the keyed query finds no rows, a second query built from tableName alone
    ''' supplies the first value instead, and the result is Nothing when both are empty.
    ''' OpenConnection's result is ignored and exceptions are caught, so a failure before a value is
    ''' read returns Nothing.
    ''' </summary>
    Public Function LookupValue(ByVal tableName As String, ByVal key As Object) As Object
        Dim sql As String
        Dim value As Object = Nothing
        If IsDBNull(key) Then key = StringPool.GetString(-1662325728)
        Try
            OpenConnection()
            sql = StringPool.GetString(-1662325704) & tableName.ToLower() & StringPool.GetString(-1662325687) & key & StringPool.GetString(-1662325586)
            Dim reader As OdbcDataReader
            Dim command As New OdbcCommand(sql, Connection)
            reader = command.ExecuteReader()
            If reader.HasRows Then
                reader.Read()
                value = reader.GetValue(0)
            Else
                reader.Close()
                sql = StringPool.GetString(-1662325704) & tableName.ToLower() & StringPool.GetString(-1662325594)
                command.CommandText = sql
                reader = command.ExecuteReader()
                If reader.HasRows Then
                    reader.Read()
                    value = reader.GetValue(0)
                Else
                    value = Nothing
                End If
            End If
            reader.Close()
            command.Dispose()
        Catch ex As Exception
        End Try
        Return value
    End Function

    ''' <summary>
    ''' Adds the rows for id to the caller's DataSet under a pooled table name and returns that
    ''' table's row count. Fill adds to an existing table, so the count also includes rows left by
    ''' earlier calls. The result is 0 when the connection cannot open.
    ''' </summary>
    Public Function FillDataSet(ByRef ds As DataSet, ByVal id As Long) As Long
        Dim sql As String
        Dim adapter As OdbcDataAdapter
        Dim rowCount As Long = 0
        If OpenConnection() Then
            sql = StringPool.GetString(-1662325609) & id.ToString()
            adapter = New OdbcDataAdapter(sql, Connection)
            adapter.Fill(ds, StringPool.GetString(-1662336996))
            rowCount = ds.Tables(StringPool.GetString(-1662336996)).Rows.Count
        End If
        Return rowCount
    End Function

    ''' <summary>
    ''' Runs one parameterized insert. The values are added as firstValue, secondValue, id, number,
    ''' thirdValue, and that order must match the ? markers because ODBC binds by position. Nothing
    ''' happens when the connection cannot open, and errors propagate.
    ''' </summary>
    Public Sub InsertRecord(ByVal id As Long, ByVal firstValue As String, ByVal secondValue As String, ByVal number As Long, ByVal thirdValue As String)
        If OpenConnection() Then
            Dim sql As String = StringPool.GetString(-1662325464)
            Dim command As New OdbcCommand(sql, Connection)
            command.Parameters.Clear()
            command.Parameters.AddWithValue(StringPool.GetString(-1662325412), firstValue)
            command.Parameters.AddWithValue(StringPool.GetString(-1662325334), secondValue)
            command.Parameters.AddWithValue(StringPool.GetString(-1662325316), id)
            command.Parameters.AddWithValue(StringPool.GetString(-1662325364), number)
            command.Parameters.AddWithValue(StringPool.GetString(-1662325352), thirdValue)
            command.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Writes value for id unless two things hold: a database setting equals the pooled value, and
    ''' the stored field already holds non-empty text. In that case the attempt is logged through
    ''' AddLogEntry and the method returns False. It also returns False when the connection cannot
    ''' open.
    ''' </summary>
    Public Function SaveOrDeleteField(ByVal id As Long, ByVal value As String) As Boolean
        Dim sql As String
        Dim command As New OdbcCommand(String.Empty, Connection)
        Dim reader As OdbcDataReader
        Dim save As Boolean = True
        If OpenConnection() Then
            If ReadSettingValue(StringPool.GetString(-1662325267), StringPool.GetString(-1662325258), StringPool.GetString(-1662334744)) = StringPool.GetString(-1662330257) Then
                sql = StringPool.GetString(-1662325282) & id.ToString()
                command.CommandText = sql
                reader = command.ExecuteReader()
                If reader.HasRows Then
                    If Not IsDBNull(reader.GetValue(0)) AndAlso reader.GetValue(0).ToString().Length > 0 Then
                        ' The reader is closed before AddLogEntry because that method runs its own
                        ' commands on the same connection.
                        reader.Close()
                        AddLogEntry(id, StringPool.GetString(-1662328312) & value)
                        save = False
                    End If
                End If
                ' Closing an already closed reader does nothing, so this Close also covers the
                ' branch above.
                reader.Close()
            End If
            If save Then
                sql = StringPool.GetString(-1662328077) & id.ToString()
                command.CommandText = sql
                command.Parameters.Clear()
                ' The single parameter carries value, while id is spliced into the SQL text.
                command.Parameters.AddWithValue(StringPool.GetString(-1662328008), value)
                command.ExecuteNonQuery()
            End If
        Else
            save = False
        End If
        Return save
    End Function

    ''' <summary>
    ''' Returns a DossierSummary even when no row matches, because FillFromRow's result is ignored.
    ''' Only the omschrijving column is copied, into a field of that name.
    ''' </summary>
    Public Function LoadDossierSummary(ByVal id As Long) As DossierSummary
        Dim summary As New DossierSummary()
        FillFromRow("SELECT omschrijving FROM aanvraag WHERE id = ?", id, summary)
        Return summary
    End Function

    ''' <summary>
    ''' Copies every column of the matching aanvraag row into fields of the same name, then sets the
    ''' applicant, address and proposal references from the arguments, replacing anything the row
    ''' put there. The applicant list always starts with the client, and the partner is added only
    ''' when partnerId is above 0. CInt throws OverflowException for an id outside the Integer
    ''' range, such as 3000000000.
    ''' </summary>
    Public Function LoadLoanApplication(ByVal id As Long, ByVal clientId As Long, ByVal partnerId As Long, ByVal partyId As Long, ByVal caseId As Long) As LoanApplication
        Dim loan As New LoanApplication()
        FillFromRow("SELECT * FROM aanvraag WHERE id = ?", id, loan)
        loan.eersteAanvrager = New PrimaryApplicant With {.Id = CInt(clientId)}
        loan.aanvragersParticulier = New List(Of Applicant) From {New Applicant With {.Id = CInt(clientId)}}
        If partnerId > 0 Then loan.aanvragersParticulier.Add(New Applicant With {.Id = CInt(partnerId)})
        loan.correspondentieadres = New CorrespondenceAddress With {.Id = CInt(partyId)}
        loan.bestaandePropositie = New ExistingProposal With {.Id = CInt(caseId)}
        Return loan
    End Function

    ''' <summary>
    ''' bsn is aliased to SocialSecurityNumber so FillFromRow finds that field. An id with no row
    ''' leaves every field Nothing.
    ''' </summary>
    Public Function LoadPersonDetails(ByVal personId As Long) As PersonDetails
        Dim details As New PersonDetails()
        FillFromRow("SELECT geslacht, initialen, titel, voornaam, tussenvoegsel, achternaam, bsn AS SocialSecurityNumber, geboortedatum, burgerlijkestaat FROM persoon WHERE id = ?", personId, details)
        Return details
    End Function

    ''' <summary>
    ''' Returns an Address even when no row matches, with its fields at their defaults. When a
    ''' person has several address rows, only the first is used.
    ''' </summary>
    Public Function LoadAddress(ByVal personId As Long) As Address
        Dim address As New Address()
        FillFromRow("SELECT straat, huisnummer, postcode, woonplaats FROM adres WHERE persoon_id = ?", personId, address)
        Return address
    End Function

    ''' <summary>
    ''' Returns Nothing rather than an empty pair when no link row exists.
    ''' </summary>
    Public Function LoadLink(ByVal personId As Long) As NameKindPair
        Dim link As New NameKindPair()
        If Not FillFromRow("SELECT naam AS Name, soort AS type FROM link WHERE persoon_id = ?", personId, link) Then link = Nothing
        Return link
    End Function

    ''' <summary>
    ''' Returns Nothing when no row exists. naam has no alias, so it is copied only into a field
    ''' named naam.
    ''' </summary>
    Public Function LoadFile(ByVal personId As Long) As FilePayload
        Dim filePayload As New FilePayload()
        If Not FillFromRow("SELECT naam, soort AS type FROM bestand WHERE persoon_id = ?", personId, filePayload) Then filePayload = Nothing
        Return filePayload
    End Function
#End Region
End Class
