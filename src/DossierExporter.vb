' Pushes client records read through OdbcDatabase into dossiers on a REST service, either for one
' record (ExportDossier) or for every row of a batch (ExportAllDossiers). Each export takes one of
' two routes. It can search the service by the record's text and then by last name and birth date.
' Or it can read a dossier id out of the record's note. It then finds or creates the dossier, its
' persons and an address, and finally posts a case and a dossier item built from the loan data.
' Every HTTP method reads base URL and credentials from the shared _generalSettings and sends the
' token from Authenticate as a query parameter. Each one writes a request trail to the file at
' logpath and adds its failures to the shared result text. The export methods call Authenticate
' again after each change to _generalSettings, so later requests carry a token obtained after that
' change.
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports RestSharp
Imports RestSharp.Authenticators

''' <summary>
''' Exports local client records into dossiers on the REST service. Every request builds its own
''' RestClient on _generalSettings.ApiBaseUrl, so changing ApiBaseUrl, ApiUser or ApiPassword
''' redirects every later call on this instance.
''' Outcome text for the current record collects in result and is written to that
''' record's file at the end.
''' </summary>
Friend NotInheritable Class DossierExporter
    ''' <summary>
    ''' Log file for request traces. It is built once in the constructor, so the instance keeps the
    ''' date text it was given at construction for as long as it lives.
    ''' </summary>
    Dim logpath As String
    ''' <summary>
    ''' Result file of the record currently being exported. It is set at the start of each record
    ''' and written once at that record's end.
    ''' </summary>
    Dim path As String
    ''' <summary>
    ''' Outcome text of the current record. The export methods, FetchDossierByQuery and
    ''' LogErrorResponse all add to it, so messages from nested calls land in the same file. It is
    ''' cleared per record, not per request.
    ''' </summary>
    Dim result As String
    ''' <summary>
    ''' ApiBaseUrl is the service, and ApiUser and ApiPassword are its Basic-auth credentials.
    ''' Database, Server, User and Password are sent as form fields by Authenticate.
    ''' </summary>
    Dim _generalSettings As ConnectionSettings

    ''' <summary>
    ''' Initialise
    ''' </summary>
    ''' <param name="APIEndpoint"></param>
    ''' <param name="username"></param>
    ''' <param name="password"></param>
    ''' <remarks></remarks>
    Public Sub New(APIEndpoint As String, username As String, password As String)

        ' The date is formatted with the same pooled pattern that FetchDossierByBirthDate uses for
        ' its birth-date query. String.Format then places it into the pooled file-name pattern,
        ' which is appended to the application's base directory.
        logpath = String.Format(AppDomain.CurrentDomain.BaseDirectory & StringPool.GetString(-1662333812), Date.Today.ToString(StringPool.GetString(-1662333801)))

        _generalSettings = New ConnectionSettings

        ' Authenticate and every request method read the arguments back from here.
        _generalSettings.ApiUser = username
        _generalSettings.ApiPassword = password
        _generalSettings.ApiBaseUrl = APIEndpoint

        ' This is the first of three Configure variants in this class. Only the first argument
        ' differs among them; the other three are the same pooled values in every call.
        ' ExportAllDossiers restores this variant before each record.
        _generalSettings.Configure(StringPool.GetString(-1662333724), StringPool.GetString(-1662333748), StringPool.GetString(-1662333757), StringPool.GetString(-1662333733))

    End Sub

    ''' <summary>
    ''' Exports the single record Id. With SearchContractNr set, it searches the service by the
    ''' record's text. If that finds nothing, it searches by last name and birth date, and it
    ''' creates a dossier with persons, address, answers, links and files when that search is also
    ''' empty. Otherwise it reads the dossier id from the record's note. In both modes a case and a
    ''' dossier item are posted only when dossier, client and party ids are all known. At the end
    ''' the collected result text goes to the record's file.
    ''' </summary>
    Public Sub ExportDossier(Id As Long)

        ' This first token comes from whatever settings the constructor or an earlier export on
        ' this instance left behind. Branches that change settings replace it.
        Dim auth As AccessToken = Authenticate()
        Dim dossierId, clientId, partnerId, partyId As Long
        Dim SearchCriteria As New CustomerRecord
        Dim admin As New OdbcDatabase
        Dim details As PersonDetails

        ' Each Id gets its own result file, placed in the folder above the application directory.
        ' GetParentDirectory returns Object, so & concatenates its string value.
        path = GetParentDirectory(AppDomain.CurrentDomain.BaseDirectory) & StringPool.GetString(-1662333658) & Id.ToString & StringPool.GetString(-1662333640)

        ' Deleting first means the AppendAllText at the end starts a fresh file rather than adding
        ' to the output of an earlier run.
        If System.IO.File.Exists(path) Then System.IO.File.Delete(path)

        ' Cleared so the file gets only this record's outcome.
        result = String.Empty

        ' The setting selects the mode for the whole call. Both modes load the same CustomerRecord
        ' by Id.
        If My.Settings.SearchContractNr Then

            SearchCriteria = admin.LoadCustomerRecord(Id)

            ' An empty search text skips the service entirely and only records a message.
            If SearchCriteria._primaryText.Length > 0 Then

                ' FetchDossierByQuery returns Nothing for any status other than OK, and it has
                ' already added the status and body to result. In that case the record ends with
                ' no further text from this method.
                Dim dossier As DossierList = FetchDossierByQuery(auth.access_token, SearchCriteria._primaryText)

                ' Waits about one second while still letting Windows messages run.
                Delay(1)

                If dossier IsNot Nothing Then

                    ' _embedded being Nothing means the text search found no dossier. When the
                    ' text search does find one, the record is only reported and not exported.
                    If dossier._embedded Is Nothing Then

                        'try to find person
                        Dim dossiers As DossierList = FetchDossierByBirthDate(auth.access_token, SearchCriteria._lastName, SearchCriteria._birthDate)

                        ' The name and birth-date search has three outcomes. No hit creates a new
                        ' dossier. Exactly one hit is reused. Anything else, including an empty
                        ' list, is reported and leaves dossierId at 0.
                        If dossiers._embedded Is Nothing Then

                            ' The creation steps run under the second Configure variant, with a
                            ' token requested right after the switch.
                            _generalSettings.Configure(StringPool.GetString(-1662333681), StringPool.GetString(-1662333748), StringPool.GetString(-1662333757), StringPool.GetString(-1662333733))

                            auth = Authenticate()

                            Dim summary As DossierSummary = admin.LoadDossierSummary(Id)

                            ' CreateDossier returns 0 on any failure. Each later step is nested
                            ' under a positive id from the step before it, so one failure stops
                            ' the rest of the chain.
                            dossierId = CreateDossier(auth.access_token, summary)

                            If dossierId > 0 Then

                                Delay(1)

                                details = admin.LoadPersonDetails(SearchCriteria._personId)
                                ' The role text is sent as a query parameter. The client and the
                                ' partner get different pooled roles.
                                clientId = CreatePerson(auth.access_token, dossierId, details, StringPool.GetString(-1662333675))

                                If clientId > 0 Then

                                    Dim address As Address = admin.LoadAddress(SearchCriteria._personId)
                                    ' The id of the created address becomes partyId. It gates the
                                    ' case creation further down and is passed to
                                    ' LoadLoanApplication.
                                    partyId = PostAddress(auth.access_token, dossierId, clientId, address)

                                    If partyId > 0 Then

                                        ' MarkAsProcessed runs under the third Configure variant
                                        ' with its own token. After it, the second variant is
                                        ' restored and a token is fetched again for the remaining
                                        ' posts.
                                        _generalSettings.Configure(StringPool.GetString(-1662333570), StringPool.GetString(-1662333748), StringPool.GetString(-1662333757), StringPool.GetString(-1662333733))
                                        auth = Authenticate()

                                        MarkAsProcessed(auth.access_token, dossierId, partyId)

                                        _generalSettings.Configure(StringPool.GetString(-1662333681), StringPool.GetString(-1662333748), StringPool.GetString(-1662333757), StringPool.GetString(-1662333733))
                                        auth = Authenticate()

                                        ' Answer, link and file are each optional: a Nothing from
                                        ' the database skips that post. Their returned ids are not
                                        ' used.
                                        Dim answer As AnswerPayload = admin.LoadPersonName(SearchCriteria._personId)
                                        If answer IsNot Nothing Then PostAnswer(auth.access_token, dossierId, clientId, answer)

                                        Dim link As NameKindPair = admin.LoadLink(SearchCriteria._personId)
                                        If link IsNot Nothing Then PostDocumentLink(auth.access_token, dossierId, clientId, link)

                                        Dim filePayload As FilePayload = admin.LoadFile(SearchCriteria._personId)
                                        If filePayload IsNot Nothing Then PostFile(auth.access_token, dossierId, clientId, filePayload)

                                        ' Here a partner is added when _partnerLastName is set. The
                                        ' existing-dossier branch checks _partnerPersonId instead.
                                        If SearchCriteria._partnerLastName.Length > 0 Then

                                            Delay(1)

                                            details = admin.LoadPersonDetails(SearchCriteria._partnerPersonId)
                                            partnerId = CreatePerson(auth.access_token, dossierId, details, StringPool.GetString(-1662333628))

                                            If partnerId > 0 Then

                                                answer = admin.LoadPersonName(SearchCriteria._partnerPersonId)
                                                If answer IsNot Nothing Then PostAnswer(auth.access_token, dossierId, partnerId, answer)

                                                link = admin.LoadLink(SearchCriteria._partnerPersonId)
                                                If link IsNot Nothing Then PostDocumentLink(auth.access_token, dossierId, partnerId, link)

                                                filePayload = admin.LoadFile(SearchCriteria._partnerPersonId)
                                                If filePayload IsNot Nothing Then PostFile(auth.access_token, dossierId, partnerId, filePayload)

                                            End If

                                        End If

                                    End If

                                End If

                            End If

                        ElseIf dossiers._embedded.klantdossiers.Count = 1 Then

                            ' With a single hit the existing dossier is reused. CInt narrows its
                            ' Long id for the request methods that take Integer.
                            dossierId = dossiers._embedded.klantdossiers(0).id

                            Dim clients As ClientPage = FetchClientPage(auth.access_token, CInt(dossierId))

                            ' Every person in the dossier is compared. When several match, the
                            ' last one wins, because the ids are simply overwritten.
                            For Each client As ClientEntry In clients.GetClients()

                                'Check if party already exists
                                If SearchCriteria._lastName.Length > 0 And client.achternaam = SearchCriteria._lastName And client.geboortedatum.ToString(StringPool.GetString(-1662333610)) = SearchCriteria._birthDate.ToString(StringPool.GetString(-1662333610)) Then

                                    clientId = client.id

                                    Dim personDetail As PersonDetail = FetchPersonDetail(auth.access_token, dossierId, clientId)

                                    partyId = personDetail.GetAddresses()(0).id

                                End If

                                If SearchCriteria._partnerLastName.Length > 0 And client.achternaam = SearchCriteria._partnerLastName And client.geboortedatum.ToString(StringPool.GetString(-1662333610)) = SearchCriteria._partnerBirthDate.ToString(StringPool.GetString(-1662333610)) Then partnerId = client.id

                            Next

                            ' A partner is added only when three things hold. The main person was
                            ' found. No dossier person matched the partner's name and birth date.
                            ' The record names a partner person.
                            If clientId > 0 And partnerId = 0 And SearchCriteria._partnerPersonId > 0 Then

                                Delay(1)

                                _generalSettings.Configure(StringPool.GetString(-1662333681), StringPool.GetString(-1662333748), StringPool.GetString(-1662333757), StringPool.GetString(-1662333733))
                                auth = Authenticate()

                                ' The relation is posted on the main client and carries partyId,
                                ' the id of that client's first address, with a pooled type.
                                Dim relation As New RelationPayload
                                relation.id = partyId
                                relation.type = StringPool.GetString(-1662333529)
                                PostRelation(auth.access_token, dossierId, clientId, relation)

                                details = admin.LoadPersonDetails(SearchCriteria._partnerPersonId)
                                ' The partner gets the same partner role as on the new-dossier
                                ' path. Its answer, link and file follow the same optional rules.
                                partnerId = CreatePerson(auth.access_token, dossierId, details, StringPool.GetString(-1662333628))

                                If partnerId > 0 Then

                                    Dim partnerAnswer As AnswerPayload = admin.LoadPersonName(SearchCriteria._partnerPersonId)
                                    If partnerAnswer IsNot Nothing Then PostAnswer(auth.access_token, dossierId, partnerId, partnerAnswer)

                                    Dim partnerLink As NameKindPair = admin.LoadLink(SearchCriteria._partnerPersonId)
                                    If partnerLink IsNot Nothing Then PostDocumentLink(auth.access_token, dossierId, partnerId, partnerLink)

                                    Dim partnerFile As FilePayload = admin.LoadFile(SearchCriteria._partnerPersonId)
                                    If partnerFile IsNot Nothing Then PostFile(auth.access_token, dossierId, partnerId, partnerFile)

                                End If

                            End If

                        Else
                            ' Reached when the list holds no dossier or more than one. dossierId
                            ' stays 0, so the gate below also adds its failure text to this
                            ' message.
                            result &= StringPool.GetString(-1662333558)
                        End If

                        ' This gate is shared by all three search outcomes. On the new-dossier
                        ' path partyId comes from PostAddress; on the reuse path it comes from the
                        ' matched client's first address.
                        If dossierId > 0 And clientId > 0 And partyId > 0 Then

                            Delay(1)

                            _generalSettings.Configure(StringPool.GetString(-1662333681), StringPool.GetString(-1662333748), StringPool.GetString(-1662333757), StringPool.GetString(-1662333733))
                            auth = Authenticate()

                            ' A contact with pooled type and name is posted before the case, and
                            ' its return value is not used.
                            Dim contact As New NameKindRecord
                            contact.type = StringPool.GetString(-1662336462)
                            contact.Name = StringPool.GetString(-1662336506)
                            CreateContact(auth.access_token, CInt(dossierId), contact)

                            Dim casePayload As New CasePayload
                            casePayload.naam = StringPool.GetString(-1662336496)
                            ' A failed CreateCase yields 0, and that 0 is still passed on to
                            ' LoadLoanApplication.
                            Dim caseId As Long = CreateCase(auth.access_token, CInt(dossierId), casePayload)

                            ' partnerId is 0 when the record has no partner or creating the
                            ' partner failed.
                            Dim loan As LoanApplication = admin.LoadLoanApplication(Id, clientId, partnerId, partyId, caseId)
                            Dim itemId As Long = CreateDossierItem(auth.access_token, CInt(dossierId), loan)

                            If itemId > 0 Then
                                result &= StringPool.GetString(-1662336392)
                                ' A workflow entry is posted only when the WorkflowId setting is
                                ' positive. The new item id is then stored back on the local
                                ' record through SaveOrDeleteField, which the note path does not
                                ' do.
                                If My.Settings.WorkflowId > 0 Then PostCaseEntry(auth.access_token, CInt(dossierId), itemId, My.Settings.WorkflowId)
                                admin.SaveOrDeleteField(Id, itemId.ToString)
                            Else
                                result &= StringPool.GetString(-1662336431)
                            End If

                        Else
                            result &= StringPool.GetString(-1662336431)
                        End If

                    Else

                        result &= StringPool.GetString(-1662336356)

                    End If

                End If

            Else

                result &= StringPool.GetString(-1662336305)

            End If

        Else

            ' Note mode: the dossier id and a one-character identifier are read from the record's
            ' _note instead of being searched for.
            SearchCriteria = admin.LoadCustomerRecord(Id)

            Dim _rawBsn As String = SearchCriteria._note
            Dim _clientIdentifier As String = String.Empty

            Dim identifierRegex As New Regex(StringPool.GetString(-1662336223))

            ' A note that fails the pooled regex only adds a message, and nothing is sent to the
            ' service.
            If identifierRegex.Match(_rawBsn).Success Then

                ' All but the last two characters form the dossier id, and the last character is
                ' the identifier. For a six-character note, characters one to four become the id,
                ' the fifth is dropped and the sixth is compared below. CLng throws
                ' InvalidCastException if the id part is not numeric.
                dossierId = CLng(_rawBsn.Substring(0, _rawBsn.Length - 2))
                _clientIdentifier = _rawBsn.Substring(_rawBsn.Length - 1)

                ' Switching credentials changes ApiUser, ApiPassword and ApiBaseUrl together, and the
                ' requests below go to ApiBaseUrl2 with a token that it issued. ExportDossier does
                ' not set the first set back; ExportAllDossiers restores it for the next record.
                If _clientIdentifier = StringPool.GetString(-1662336241) Then
                    _generalSettings.ApiUser = My.Settings.Username2
                    _generalSettings.ApiPassword = IniSettings.ShiftCharacterCodes(My.Settings.Password2)
                    _generalSettings.ApiBaseUrl = My.Settings.ApiBaseUrl2
                    auth = Authenticate()
                End If

                ' FetchDossier deserializes the body without checking the status, so a missing
                ' dossier shows up here as Nothing or as an id of 0.
                Dim dossier As DossierRecord = FetchDossier(auth.access_token, CInt(dossierId))

                If dossier Is Nothing OrElse dossier.id = 0 Then

                    result &= StringPool.GetString(-1662336249) & dossierId.ToString & StringPool.GetString(-1662336240)

                Else

                    'start searching for proceeding person
                    Dim clients As ClientPage = FetchClientPage(auth.access_token, CInt(dossierId))

                    ' Matching works as in search mode. In note mode persons are only looked up,
                    ' never created.
                    For Each client As ClientEntry In clients.GetClients()

                        If SearchCriteria._lastName.Length > 0 And client.achternaam = SearchCriteria._lastName And client.geboortedatum.ToString(StringPool.GetString(-1662333610)) = SearchCriteria._birthDate.ToString(StringPool.GetString(-1662333610)) Then

                            clientId = client.id

                            Dim personDetail As PersonDetail = FetchPersonDetail(auth.access_token, dossierId, clientId)

                            partyId = personDetail.GetAddresses()(0).id

                        End If

                        If SearchCriteria._partnerLastName.Length > 0 And client.achternaam = SearchCriteria._partnerLastName And client.geboortedatum.ToString(StringPool.GetString(-1662333610)) = SearchCriteria._partnerBirthDate.ToString(StringPool.GetString(-1662333610)) Then partnerId = client.id

                    Next

                    ' Here only a case and a dossier item are posted; there is no contact and no
                    ' MarkAsProcessed.
                    If dossierId > 0 And clientId > 0 And partyId > 0 Then

                        _generalSettings.Configure(StringPool.GetString(-1662333681), StringPool.GetString(-1662333748), StringPool.GetString(-1662333757), StringPool.GetString(-1662333733))
                        auth = Authenticate()

                        Dim casePayload As New CasePayload
                        casePayload.naam = StringPool.GetString(-1662336496)
                        Dim caseId As Long = CreateCase(auth.access_token, CInt(dossierId), casePayload)

                        Dim itemId As Long
                        Dim loan As LoanApplication = admin.LoadLoanApplication(Id, clientId, partnerId, partyId, caseId)
                        itemId = CreateDossierItem(auth.access_token, CInt(dossierId), loan)

                        If itemId > 0 Then

                            result &= StringPool.GetString(-1662336392)

                            ' When the WorkflowId setting is not positive, a value from
                            ' LookupValue with two pooled keys is tried instead. Nothing or a
                            ' non-positive value posts no workflow entry.
                            If My.Settings.WorkflowId > 0 Then
                                PostCaseEntry(auth.access_token, CInt(dossierId), itemId, My.Settings.WorkflowId)
                            Else
                                Dim workflowValue As Object = admin.LookupValue(StringPool.GetString(-1662336177), StringPool.GetString(-1662336162))
                                If workflowValue IsNot Nothing AndAlso CInt(workflowValue) > 0 Then PostCaseEntry(auth.access_token, CInt(dossierId), itemId, CLng(workflowValue))
                            End If

                        Else
                            result &= StringPool.GetString(-1662336431)
                        End If

                    Else
                        result &= StringPool.GetString(-1662336172)
                    End If

                End If

            Else

                result &= StringPool.GetString(-1662336050)

            End If

        End If

        ' An exception anywhere above skips both closing the connection and writing the result
        ' file.
        admin.CloseConnection()

        ' AppendAllText creates the file deleted at the start, so the file holds only this call's
        ' result.
        System.IO.File.AppendAllText(path, result)

    End Sub

    ''' <summary>
    ''' Runs the export for every row FillDataSet loads for Id. Each record starts from zeroed ids,
    ''' the initial Configure and the first credential set, writes its own result file and one
    ''' outcome row through InsertRecord. Unlike ExportDossier, it does not mark the dossier, create
    ''' a contact, add a missing partner to an existing dossier, or post a workflow entry on the
    ''' search path.
    ''' </summary>
    Public Sub ExportAllDossiers(Id As Long)

        ' One token serves the whole batch. It is renewed only where the loop changes settings.
        Dim auth As AccessToken = Authenticate()
        Dim dossierId, clientId, partnerId, partyId As Long
        Dim SearchCriteria As New CustomerRecord
        Dim admin As New OdbcDatabase
        Dim details As PersonDetails
        Dim resultDBB As DataSet = New DataSet
        ' FillDataSet fills resultDBB and returns the row count that bounds the loop. A count of 0
        ' runs no record but still closes the connection and sets the final clipboard text.
        Dim iterDBB As Long = admin.FillDataSet(resultDBB, Id)
        Dim counter, recordId As Long
        Dim _rcResult, _rcComment As String
        Dim percent As Decimal
        ' Snapshot of the credentials at batch start. Each record compares against it to spot a
        ' switch left by the record before.
        Dim firstSet As New ConnectionSettings With {.ApiUser = _generalSettings.ApiUser, .ApiPassword = _generalSettings.ApiPassword, .ApiBaseUrl = _generalSettings.ApiBaseUrl}

        For counter = 1 To iterDBB

            Delay(1)

            ' Zeroing stops a record from inheriting dossier, client, partner or party ids from
            ' the previous one. That matters because the gates test these ids for being positive.
            dossierId = 0
            clientId = 0
            partnerId = 0
            partyId = 0

            ' Rows are zero-based, hence counter - 1. The table and the id column are named by
            ' pooled strings.
            recordId = CLng(resultDBB.Tables(StringPool.GetString(-1662336996)).Rows(CInt(counter - 1))(StringPool.GetString(-1662337008)))

            ' counter / iterDBB is Double division. With 3 rows the values are 33, 67 and 100.
            ' With 8 rows the first is 12, because Math.Round rounds 12.5 to the even neighbour.
            percent = Math.Round(100 * counter / iterDBB)
            ' Progress is published as text on the Windows clipboard. Clipboard.SetText needs the
            ' calling thread to be a single-threaded apartment.
            System.Windows.Forms.Clipboard.SetText(StringPool.GetString(-1662336925) & percent.ToString)

            ' Outcome code and comment for InsertRecord. Only the search branches set them, so in
            ' note mode every record is inserted with these reset values.
            _rcResult = 0
            _rcComment = String.Empty

            result = String.Empty

            ' Restores the initial settings for each record, because an earlier record may have
            ' left Configure with another value or switched to the second credential set. auth is
            ' renewed only after such a switch, so otherwise the lookups use the token from the
            ' previous record's last Authenticate.
            _generalSettings.Configure(StringPool.GetString(-1662333724), StringPool.GetString(-1662333748), StringPool.GetString(-1662333757), StringPool.GetString(-1662333733))
            If _generalSettings.ApiUser <> firstSet.ApiUser OrElse _generalSettings.ApiPassword <> firstSet.ApiPassword OrElse _generalSettings.ApiBaseUrl <> firstSet.ApiBaseUrl Then
                _generalSettings.ApiUser = firstSet.ApiUser
                _generalSettings.ApiPassword = firstSet.ApiPassword
                _generalSettings.ApiBaseUrl = firstSet.ApiBaseUrl
                auth = Authenticate()
            End If

            ' The result file is named by the row's recordId, not by the batch Id.
            path = GetParentDirectory(AppDomain.CurrentDomain.BaseDirectory) & StringPool.GetString(-1662333658) & recordId.ToString & StringPool.GetString(-1662333640)

            If System.IO.File.Exists(path) Then System.IO.File.Delete(path)

            If My.Settings.SearchContractNr Then

                SearchCriteria = admin.LoadCustomerRecord(recordId)

                If SearchCriteria._primaryText.Length > 0 Then

                    ' Unlike ExportDossier, no Delay follows this search. A Nothing result leaves
                    ' only what FetchDossierByQuery itself added to result.
                    Dim dossier As DossierList = FetchDossierByQuery(auth.access_token, SearchCriteria._primaryText)

                    If dossier IsNot Nothing Then

                        If dossier._embedded Is Nothing Then

                            Dim dossiers As DossierList = FetchDossierByBirthDate(auth.access_token, SearchCriteria._lastName, SearchCriteria._birthDate)

                            If dossiers._embedded Is Nothing Then

                                ' Creation runs under the second Configure variant with a new
                                ' token, without the pauses ExportDossier puts between steps.
                                _generalSettings.Configure(StringPool.GetString(-1662333681), StringPool.GetString(-1662333748), StringPool.GetString(-1662333757), StringPool.GetString(-1662333733))

                                auth = Authenticate()

                                Dim summary As DossierSummary = admin.LoadDossierSummary(recordId)

                                dossierId = CreateDossier(auth.access_token, summary)

                                If dossierId > 0 Then

                                    details = admin.LoadPersonDetails(SearchCriteria._personId)
                                    clientId = CreatePerson(auth.access_token, dossierId, details, StringPool.GetString(-1662333675))

                                    If clientId > 0 Then

                                        Dim address As Address = admin.LoadAddress(SearchCriteria._personId)
                                        partyId = PostAddress(auth.access_token, dossierId, clientId, address)

                                        If partyId > 0 Then

                                            Dim answer As AnswerPayload = admin.LoadPersonName(SearchCriteria._personId)
                                            If answer IsNot Nothing Then PostAnswer(auth.access_token, dossierId, clientId, answer)

                                            Dim link As NameKindPair = admin.LoadLink(SearchCriteria._personId)
                                            If link IsNot Nothing Then PostDocumentLink(auth.access_token, dossierId, clientId, link)

                                            Dim filePayload As FilePayload = admin.LoadFile(SearchCriteria._personId)
                                            If filePayload IsNot Nothing Then PostFile(auth.access_token, dossierId, clientId, filePayload)

                                            ' The partner is created whenever _partnerLastName is
                                            ' set, with its data loaded by _partnerPersonId.
                                            If SearchCriteria._partnerLastName.Length > 0 Then

                                                details = admin.LoadPersonDetails(SearchCriteria._partnerPersonId)
                                                partnerId = CreatePerson(auth.access_token, dossierId, details, StringPool.GetString(-1662333628))

                                                If partnerId > 0 Then

                                                    answer = admin.LoadPersonName(SearchCriteria._partnerPersonId)
                                                    If answer IsNot Nothing Then PostAnswer(auth.access_token, dossierId, partnerId, answer)

                                                    link = admin.LoadLink(SearchCriteria._partnerPersonId)
                                                    If link IsNot Nothing Then PostDocumentLink(auth.access_token, dossierId, partnerId, link)

                                                    filePayload = admin.LoadFile(SearchCriteria._partnerPersonId)
                                                    If filePayload IsNot Nothing Then PostFile(auth.access_token, dossierId, partnerId, filePayload)

                                                End If

                                            End If

                                        End If

                                    End If

                                End If

                            ElseIf dossiers._embedded.klantdossiers.Count = 1 Then

                                dossierId = dossiers._embedded.klantdossiers(0).id

                                Dim clients As ClientPage = FetchClientPage(auth.access_token, CInt(dossierId))

                                ' Matching sets clientId, partyId and partnerId only. A partner
                                ' that does not match is not created here.
                                For Each client As ClientEntry In clients.GetClients()

                                    If SearchCriteria._lastName.Length > 0 And client.achternaam = SearchCriteria._lastName And client.geboortedatum.ToString(StringPool.GetString(-1662333610)) = SearchCriteria._birthDate.ToString(StringPool.GetString(-1662333610)) Then

                                        clientId = client.id

                                        Dim personDetail As PersonDetail = FetchPersonDetail(auth.access_token, dossierId, clientId)

                                        partyId = personDetail.GetAddresses()(0).id

                                    End If

                                    If SearchCriteria._partnerLastName.Length > 0 And client.achternaam = SearchCriteria._partnerLastName And client.geboortedatum.ToString(StringPool.GetString(-1662333610)) = SearchCriteria._partnerBirthDate.ToString(StringPool.GetString(-1662333610)) Then partnerId = client.id

                                Next

                            Else
                                ' These outcome values do not survive. The gate below fails
                                ' because dossierId is still 0, and it overwrites them, so
                                ' InsertRecord receives the generic failure pair while the file
                                ' gets both texts.
                                result &= StringPool.GetString(-1662333558)
                                _rcResult = StringPool.GetString(-1662336901)
                                _rcComment = StringPool.GetString(-1662336945)
                            End If

                            ' Gate for the case and the item. In batch mode no contact is created
                            ' before the case.
                            If dossierId > 0 And clientId > 0 And partyId > 0 Then

                                _generalSettings.Configure(StringPool.GetString(-1662333681), StringPool.GetString(-1662333748), StringPool.GetString(-1662333757), StringPool.GetString(-1662333733))
                                auth = Authenticate()

                                Dim casePayload As New CasePayload
                                casePayload.naam = StringPool.GetString(-1662336496)
                                Dim caseId As Long = CreateCase(auth.access_token, CInt(dossierId), casePayload)

                                Dim loan As LoanApplication = admin.LoadLoanApplication(recordId, clientId, partnerId, partyId, caseId)
                                Dim itemId As Long = CreateDossierItem(auth.access_token, CInt(dossierId), loan)

                                ' Success and failure each set their own outcome pair. The failure
                                ' pair here is the same one used when the gate is not met.
                                If itemId > 0 Then
                                    result &= StringPool.GetString(-1662336392)
                                    _rcResult = StringPool.GetString(-1662336775)
                                    _rcComment = StringPool.GetString(-1662336818)
                                Else
                                    result &= StringPool.GetString(-1662336431)
                                    _rcResult = StringPool.GetString(-1662336901)
                                    _rcComment = StringPool.GetString(-1662336727)
                                End If

                            Else
                                result &= StringPool.GetString(-1662336431)
                                _rcResult = StringPool.GetString(-1662336901)
                                _rcComment = StringPool.GetString(-1662336727)
                            End If

                        Else
                            ' The text search found a dossier, so the record is reported with its
                            ' own outcome comment and not exported.
                            result &= StringPool.GetString(-1662336356)
                            _rcResult = StringPool.GetString(-1662336901)
                            _rcComment = StringPool.GetString(-1662336746)
                        End If

                    End If

                Else
                    ' Empty search text gives the failure code with a comment of its own.
                    result &= StringPool.GetString(-1662336305)
                    _rcResult = StringPool.GetString(-1662336901)
                    _rcComment = StringPool.GetString(-1662336693)
                End If

            Else

                SearchCriteria = admin.LoadCustomerRecord(recordId)

                Dim _rawBsn As String = SearchCriteria._note
                Dim _clientIdentifier As String = String.Empty

                Dim identifierRegex As New Regex(StringPool.GetString(-1662336223))

                ' Same note parsing as in ExportDossier: the id comes from all but the last two
                ' characters and the identifier from the last one.
                If identifierRegex.Match(_rawBsn).Success Then

                    dossierId = CLng(_rawBsn.Substring(0, _rawBsn.Length - 2))
                    _clientIdentifier = _rawBsn.Substring(_rawBsn.Length - 1)

                    If _clientIdentifier = StringPool.GetString(-1662336241) Then
                        _generalSettings.ApiUser = My.Settings.Username2
                        _generalSettings.ApiPassword = IniSettings.ShiftCharacterCodes(My.Settings.Password2)
                        _generalSettings.ApiBaseUrl = My.Settings.ApiBaseUrl2
                        auth = Authenticate()
                    End If

                    Dim dossier As DossierRecord = FetchDossier(auth.access_token, CInt(dossierId))

                    If dossier Is Nothing OrElse dossier.id = 0 Then

                        result &= StringPool.GetString(-1662336249) & dossierId.ToString & StringPool.GetString(-1662336240)

                    Else

                        Dim clients As ClientPage = FetchClientPage(auth.access_token, CInt(dossierId))

                        For Each client As ClientEntry In clients.GetClients()

                            If SearchCriteria._lastName.Length > 0 And client.achternaam = SearchCriteria._lastName And client.geboortedatum.ToString(StringPool.GetString(-1662333610)) = SearchCriteria._birthDate.ToString(StringPool.GetString(-1662333610)) Then

                                clientId = client.id

                                Dim personDetail As PersonDetail = FetchPersonDetail(auth.access_token, dossierId, clientId)

                                partyId = personDetail.GetAddresses()(0).id

                            End If

                            If SearchCriteria._partnerLastName.Length > 0 And client.achternaam = SearchCriteria._partnerLastName And client.geboortedatum.ToString(StringPool.GetString(-1662333610)) = SearchCriteria._partnerBirthDate.ToString(StringPool.GetString(-1662333610)) Then partnerId = client.id

                        Next

                        ' Note mode in the batch posts no workflow entry and leaves the outcome
                        ' fields at their reset values.
                        If dossierId > 0 And clientId > 0 And partyId > 0 Then

                            _generalSettings.Configure(StringPool.GetString(-1662333681), StringPool.GetString(-1662333748), StringPool.GetString(-1662333757), StringPool.GetString(-1662333733))
                            auth = Authenticate()

                            Dim casePayload As New CasePayload
                            casePayload.naam = StringPool.GetString(-1662336496)
                            Dim caseId As Long = CreateCase(auth.access_token, CInt(dossierId), casePayload)

                            Dim loan As LoanApplication = admin.LoadLoanApplication(recordId, clientId, partnerId, partyId, caseId)
                            Dim itemId As Long = CreateDossierItem(auth.access_token, CInt(dossierId), loan)

                            If itemId > 0 Then
                                result &= StringPool.GetString(-1662336392)
                            Else
                                result &= StringPool.GetString(-1662336431)
                            End If

                        Else
                            ' This text differs from the search-mode failure text when no client
                            ' or party was matched.
                            result &= StringPool.GetString(-1662336577)
                        End If

                    End If

                Else

                    result &= StringPool.GetString(-1662336050)

                End If

            End If

            ' One outcome row per record, linked to the batch Id and tagged with a pooled string.
            admin.InsertRecord(recordId, _rcResult, _rcComment, Id, StringPool.GetString(-1662336553))

            ' Written after InsertRecord. An exception in either skips the rest of the batch and
            ' the final connection close.
            System.IO.File.AppendAllText(path, result)

        Next

        admin.CloseConnection()

        ' The final clipboard text marks the end of the batch.
        System.Windows.Forms.Clipboard.SetText(StringPool.GetString(-1662335444))

    End Sub

    ''' <summary>
    ''' GET on the dossier collection, used only by Run. The body is deserialized without a status
    ''' check. An error body yields whatever DossierList JsonConvert can build from it, and empty
    ''' content yields Nothing.
    ''' </summary>
    Public Function FetchDossierList(token As String) As DossierList

        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335453), Method.GET)
        ' TLS 1.2 is set on the process-wide ServicePointManager before Execute. The same
        ' assignment appears in every request method and in Authenticate.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        Dim response As IRestResponse = client.Execute(request)
        Return JsonConvert.DeserializeObject(Of DossierList)(response.Content)

    End Function

    ''' <summary>
    ''' The dossier path is the pooled collection prefix followed by the numeric id. The same prefix
    ''' starts every per-dossier path in this class.
    ''' </summary>
    Public Function FetchDossier(token As String, dossierId As Integer) As DossierRecord

        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335472) & dossierId.ToString, Method.GET)
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        Dim response As IRestResponse = client.Execute(request)
        Return JsonConvert.DeserializeObject(Of DossierRecord)(response.Content)

    End Function

    ''' <summary>
    ''' Same path as CreatePerson's POST. The GET lists the dossier's persons.
    ''' </summary>
    Public Function FetchClientPage(token As String, dossierId As Integer) As ClientPage

        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335472) & dossierId.ToString & StringPool.GetString(-1662335373), Method.GET)
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        Dim response As IRestResponse = client.Execute(request)
        Return JsonConvert.DeserializeObject(Of ClientPage)(response.Content)

    End Function

    ''' <summary>
    ''' Text search over dossiers: the query goes in a pooled query parameter next to the token.
    ''' </summary>
    Public Function FetchDossierByQuery(token As String, query As String) As DossierList

        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335472), Method.GET)
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        request.AddQueryParameter(StringPool.GetString(-1662335402), query)
        Dim response As IRestResponse = client.Execute(request)

        ' Only 200 OK is deserialized. Any other status is logged, added to result with its
        ' numeric code and body, and answered with Nothing.
        Select Case response.StatusCode
            Case HttpStatusCode.OK
                Return JsonConvert.DeserializeObject(Of DossierList)(response.Content)
        End Select

        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335325) & response.StatusCode.ToString & StringPool.GetString(-1662335352) & response.Content & StringPool.GetString(-1662335250))
        result &= StringPool.GetString(-1662335259) & CInt(response.StatusCode) & StringPool.GetString(-1662335191) & response.Content

        Return Nothing

    End Function

    ''' <summary>
    ''' Search by last name and birth date, with the date formatted by the same pooled pattern used
    ''' in the log file name. There is no status check, so callers see only what the body
    ''' deserializes to.
    ''' </summary>
    Public Function FetchDossierByBirthDate(token As String, lastname As String, dob As Date) As DossierList

        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335472), Method.GET)
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        request.AddQueryParameter(StringPool.GetString(-1662335172), lastname)
        request.AddQueryParameter(StringPool.GetString(-1662335219), Format(dob, StringPool.GetString(-1662333801)))
        Dim response As IRestResponse = client.Execute(request)
        Return JsonConvert.DeserializeObject(Of DossierList)(response.Content)

    End Function

    ''' <summary>
    ''' Reads the per-person sub-collection that PostAddress and PostRelation write to.
    ''' </summary>
    Public Function FetchPersonDetail(token As String, dossierId As Long, clientId As Long) As PersonDetail

        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335472) & dossierId.ToString & StringPool.GetString(-1662335207) & clientId.ToString & StringPool.GetString(-1662335107), Method.GET)
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        Dim response As IRestResponse = client.Execute(request)
        Return JsonConvert.DeserializeObject(Of PersonDetail)(response.Content)

    End Function

    ''' <summary>
    ''' Creates a dossier from summary and returns the id parsed from a response header. It returns
    ''' 0 when the status is not 201 Created or when no header matches.
    ''' </summary>
    Public Function CreateDossier(token As String, summary As DossierSummary) As Long

        Dim id As Long = 0
        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335453), Method.POST)
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        request.AddHeader(StringPool.GetString(-1662335155), StringPool.GetString(-1662335144))
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore
        ' NullValueHandling.Ignore leaves null properties out of the JSON. With
        ' ParameterType.RequestBody, RestSharp sends the value as the raw body and uses the
        ' parameter name as its content type.
        request.AddParameter(StringPool.GetString(-1662335069), JsonConvert.SerializeObject(summary, settings), ParameterType.RequestBody)
        Dim response As IRestResponse = client.Execute(request)

        ' Each write logs three lines: a pooled heading, the request JSON serialized a second time
        ' with the same settings, and the numeric status with the response body.
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335053))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335075) & JsonConvert.SerializeObject(summary, settings) & StringPool.GetString(-1662335000))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335007) & CInt(response.StatusCode) & StringPool.GetString(-1662335030) & response.Content & StringPool.GetString(-1662335250))

        ' On 201 the new id is group 1 of the pooled regex applied to the header with the pooled
        ' name. If that group captures 4711, the method returns 4711. A later matching header
        ' would overwrite an earlier one.
        If response.StatusCode = HttpStatusCode.Created Then
            For Each header As Parameter In response.Headers
                If header.Name = StringPool.GetString(-1662335037) Then
                    Dim idPattern As String = StringPool.GetString(-1662335022)
                    Dim idRegex As New Regex(idPattern)
                    Dim idMatch As Match = idRegex.Match(CStr(header.Value))
                    If idMatch.Success Then id = CLng(idMatch.Groups(1).Value)
                End If
            Next
        ElseIf response.StatusCode = HttpStatusCode.BadRequest Then
            LogErrorResponse(StringPool.GetString(-1662335963), String.Empty, response.Content)
        Else
            LogErrorResponse(StringPool.GetString(-1662335963), response.StatusCode, String.Empty)
        End If

        Return id

    End Function

    ''' <summary>
    ''' Creates a person in the dossier's person collection, the path FetchClientPage reads, with
    ''' role as an extra query parameter. It returns the new id, or 0 on failure.
    ''' </summary>
    Public Function CreatePerson(token As String, dossierId As Long, details As PersonDetails, role As String) As Long

        Dim id As Long = 0
        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335472) & dossierId.ToString & StringPool.GetString(-1662335373), Method.POST)
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        request.AddQueryParameter(StringPool.GetString(-1662335950), role)
        request.AddHeader(StringPool.GetString(-1662335155), StringPool.GetString(-1662335144))
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore
        request.AddParameter(StringPool.GetString(-1662335069), JsonConvert.SerializeObject(details, settings), ParameterType.RequestBody)
        Dim response As IRestResponse = client.Execute(request)

        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335992))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335075) & JsonConvert.SerializeObject(details, settings) & StringPool.GetString(-1662335000))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335007) & CInt(response.StatusCode) & StringPool.GetString(-1662335030) & response.Content & StringPool.GetString(-1662335250))

        If response.StatusCode = HttpStatusCode.Created Then
            For Each header As Parameter In response.Headers
                If header.Name = StringPool.GetString(-1662335037) Then
                    Dim idPattern As String = StringPool.GetString(-1662335022)
                    Dim idRegex As New Regex(idPattern)
                    Dim idMatch As Match = idRegex.Match(CStr(header.Value))
                    If idMatch.Success Then id = CLng(idMatch.Groups(1).Value)
                End If
            Next
        ElseIf response.StatusCode = HttpStatusCode.BadRequest Then
            LogErrorResponse(StringPool.GetString(-1662335980), String.Empty, response.Content)
        Else
            LogErrorResponse(StringPool.GetString(-1662335980), response.StatusCode, String.Empty)
        End If

        Return id

    End Function

    ''' <summary>
    ''' Posts an answer under one person of a dossier. The path adds the person id and a pooled
    ''' sub-path to the dossier path. Callers ignore the returned id.
    ''' </summary>
    Public Function PostAnswer(token As String, dossierId As Long, clientId As Long, answer As AnswerPayload) As Long

        Dim id As Long = 0
        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335472) & dossierId.ToString & StringPool.GetString(-1662335207) & clientId.ToString & StringPool.GetString(-1662335897), Method.POST)
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        request.AddHeader(StringPool.GetString(-1662335155), StringPool.GetString(-1662335144))
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore
        request.AddParameter(StringPool.GetString(-1662335069), JsonConvert.SerializeObject(answer, settings), ParameterType.RequestBody)
        Dim response As IRestResponse = client.Execute(request)

        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335922))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335075) & JsonConvert.SerializeObject(answer, settings) & StringPool.GetString(-1662335000))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335007) & CInt(response.StatusCode) & StringPool.GetString(-1662335030) & response.Content & StringPool.GetString(-1662335250))

        If response.StatusCode = HttpStatusCode.Created Then
            For Each header As Parameter In response.Headers
                If header.Name = StringPool.GetString(-1662335037) Then
                    Dim idPattern As String = StringPool.GetString(-1662335022)
                    Dim idRegex As New Regex(idPattern)
                    Dim idMatch As Match = idRegex.Match(CStr(header.Value))
                    If idMatch.Success Then id = CLng(idMatch.Groups(1).Value)
                End If
            Next
        ElseIf response.StatusCode = HttpStatusCode.BadRequest Then
            LogErrorResponse(StringPool.GetString(-1662335917), String.Empty, response.Content)
        Else
            LogErrorResponse(StringPool.GetString(-1662335917), response.StatusCode, String.Empty)
        End If

        Return id

    End Function

    ''' <summary>
    ''' Same request shape as PostAnswer, with a different sub-path and log heading.
    ''' </summary>
    Public Function PostDocumentLink(token As String, dossierId As Long, clientId As Long, link As NameKindPair) As Long

        Dim id As Long = 0
        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335472) & dossierId.ToString & StringPool.GetString(-1662335207) & clientId.ToString & StringPool.GetString(-1662335813), Method.POST)
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        request.AddHeader(StringPool.GetString(-1662335155), StringPool.GetString(-1662335144))
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore
        request.AddParameter(StringPool.GetString(-1662335069), JsonConvert.SerializeObject(link, settings), ParameterType.RequestBody)
        Dim response As IRestResponse = client.Execute(request)

        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335868))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335075) & JsonConvert.SerializeObject(link, settings) & StringPool.GetString(-1662335000))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335007) & CInt(response.StatusCode) & StringPool.GetString(-1662335030) & response.Content & StringPool.GetString(-1662335250))

        If response.StatusCode = HttpStatusCode.Created Then
            For Each header As Parameter In response.Headers
                If header.Name = StringPool.GetString(-1662335037) Then
                    Dim idPattern As String = StringPool.GetString(-1662335022)
                    Dim idRegex As New Regex(idPattern)
                    Dim idMatch As Match = idRegex.Match(CStr(header.Value))
                    If idMatch.Success Then id = CLng(idMatch.Groups(1).Value)
                End If
            Next
        ElseIf response.StatusCode = HttpStatusCode.BadRequest Then
            LogErrorResponse(StringPool.GetString(-1662335763), String.Empty, response.Content)
        Else
            LogErrorResponse(StringPool.GetString(-1662335763), response.StatusCode, String.Empty)
        End If

        Return id

    End Function

    ''' <summary>
    ''' Same request shape again, for a file payload. Its id is not used by the exports either.
    ''' </summary>
    Public Function PostFile(token As String, dossierId As Long, clientId As Long, filePayload As FilePayload) As Long

        Dim id As Long = 0
        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335472) & dossierId.ToString & StringPool.GetString(-1662335207) & clientId.ToString & StringPool.GetString(-1662335751), Method.POST)
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        request.AddHeader(StringPool.GetString(-1662335155), StringPool.GetString(-1662335144))
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore
        request.AddParameter(StringPool.GetString(-1662335069), JsonConvert.SerializeObject(filePayload, settings), ParameterType.RequestBody)
        Dim response As IRestResponse = client.Execute(request)

        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335808))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335075) & JsonConvert.SerializeObject(filePayload, settings) & StringPool.GetString(-1662335000))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335007) & CInt(response.StatusCode) & StringPool.GetString(-1662335030) & response.Content & StringPool.GetString(-1662335250))

        If response.StatusCode = HttpStatusCode.Created Then
            For Each header As Parameter In response.Headers
                If header.Name = StringPool.GetString(-1662335037) Then
                    Dim idPattern As String = StringPool.GetString(-1662335022)
                    Dim idRegex As New Regex(idPattern)
                    Dim idMatch As Match = idRegex.Match(CStr(header.Value))
                    If idMatch.Success Then id = CLng(idMatch.Groups(1).Value)
                End If
            Next
        ElseIf response.StatusCode = HttpStatusCode.BadRequest Then
            LogErrorResponse(StringPool.GetString(-1662335707), String.Empty, response.Content)
        Else
            LogErrorResponse(StringPool.GetString(-1662335707), response.StatusCode, String.Empty)
        End If

        Return id

    End Function

    ''' <summary>
    ''' Posts to the sub-path shared with FetchPersonDetail and PostRelation. The returned id
    ''' becomes partyId in the new-dossier flow, so a 0 here stops everything that follows in that
    ''' flow.
    ''' </summary>
    Public Function PostAddress(token As String, dossierId As Long, clientId As Long, address As Address) As Long

        Dim id As Long = 0
        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335472) & dossierId.ToString & StringPool.GetString(-1662335207) & clientId.ToString & StringPool.GetString(-1662335107), Method.POST)
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        request.AddHeader(StringPool.GetString(-1662335155), StringPool.GetString(-1662335144))
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore
        request.AddParameter(StringPool.GetString(-1662335069), JsonConvert.SerializeObject(address, settings), ParameterType.RequestBody)
        Dim response As IRestResponse = client.Execute(request)

        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335734))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335075) & JsonConvert.SerializeObject(address, settings) & StringPool.GetString(-1662335000))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335007) & CInt(response.StatusCode) & StringPool.GetString(-1662335030) & response.Content & StringPool.GetString(-1662335250))

        If response.StatusCode = HttpStatusCode.Created Then
            For Each header As Parameter In response.Headers
                If header.Name = StringPool.GetString(-1662335037) Then
                    Dim idPattern As String = StringPool.GetString(-1662335022)
                    Dim idRegex As New Regex(idPattern)
                    Dim idMatch As Match = idRegex.Match(CStr(header.Value))
                    If idMatch.Success Then id = CLng(idMatch.Groups(1).Value)
                End If
            Next
        ElseIf response.StatusCode = HttpStatusCode.BadRequest Then
            LogErrorResponse(StringPool.GetString(-1662335722), String.Empty, response.Content)
        Else
            LogErrorResponse(StringPool.GetString(-1662335722), response.StatusCode, String.Empty)
        End If

        Return id

    End Function

    ''' <summary>
    ''' Posts relation to the same per-person sub-path as PostAddress. The returned id is not used.
    ''' </summary>
    Public Function PostRelation(token As String, dossierId As Long, clientId As Long, relation As RelationPayload) As Long

        Dim id As Long = 0
        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335472) & dossierId.ToString & StringPool.GetString(-1662335207) & clientId.ToString & StringPool.GetString(-1662335107), Method.POST)
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        request.AddHeader(StringPool.GetString(-1662335155), StringPool.GetString(-1662335144))
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore
        request.AddParameter(StringPool.GetString(-1662335069), JsonConvert.SerializeObject(relation, settings), ParameterType.RequestBody)
        Dim response As IRestResponse = client.Execute(request)

        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335639))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335075) & JsonConvert.SerializeObject(relation, settings) & StringPool.GetString(-1662335000))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335007) & CInt(response.StatusCode) & StringPool.GetString(-1662335030) & response.Content & StringPool.GetString(-1662335250))

        If response.StatusCode = HttpStatusCode.Created Then
            For Each header As Parameter In response.Headers
                If header.Name = StringPool.GetString(-1662335037) Then
                    Dim idPattern As String = StringPool.GetString(-1662335022)
                    Dim idRegex As New Regex(idPattern)
                    Dim idMatch As Match = idRegex.Match(CStr(header.Value))
                    If idMatch.Success Then id = CLng(idMatch.Groups(1).Value)
                End If
            Next
        ElseIf response.StatusCode = HttpStatusCode.BadRequest Then
            LogErrorResponse(StringPool.GetString(-1662335667), String.Empty, response.Content)
        Else
            LogErrorResponse(StringPool.GetString(-1662335667), response.StatusCode, String.Empty)
        End If

        Return id

    End Function

    ''' <summary>
    ''' Creates the dossier item from the loan data. The id is parsed as Long and narrowed on
    ''' return, and CInt throws OverflowException for an id above 2147483647.
    ''' </summary>
    Public Function CreateDossierItem(token As String, dossierId As Integer, loan As LoanApplication) As Integer

        Dim id As Long = 0
        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335472) & dossierId.ToString & StringPool.GetString(-1662335660), Method.POST)
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        request.AddHeader(StringPool.GetString(-1662335155), StringPool.GetString(-1662335144))
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore
        request.AddParameter(StringPool.GetString(-1662335069), JsonConvert.SerializeObject(loan, settings), ParameterType.RequestBody)
        Dim response As IRestResponse = client.Execute(request)

        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335560))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335075) & JsonConvert.SerializeObject(loan, settings) & StringPool.GetString(-1662335000))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335007) & CInt(response.StatusCode) & StringPool.GetString(-1662335030) & response.Content & StringPool.GetString(-1662335250))

        If response.StatusCode = HttpStatusCode.Created Then
            For Each header As Parameter In response.Headers
                If header.Name = StringPool.GetString(-1662335037) Then
                    Dim idPattern As String = StringPool.GetString(-1662335022)
                    Dim idRegex As New Regex(idPattern)
                    Dim idMatch As Match = idRegex.Match(CStr(header.Value))
                    If idMatch.Success Then id = CLng(idMatch.Groups(1).Value)
                End If
            Next
        ElseIf response.StatusCode = HttpStatusCode.BadRequest Then
            LogErrorResponse(StringPool.GetString(-1662335614), String.Empty, response.Content)
        Else
            LogErrorResponse(StringPool.GetString(-1662335614), response.StatusCode, String.Empty)
        End If

        Return CInt(id)

    End Function

    ''' <summary>
    ''' Creates a case in the dossier. Here, and in PostCaseEntry and CreateContact, the header
    ''' value is the pooled string also used as the body parameter name; the other posts use a
    ''' different pooled value.
    ''' </summary>
    Public Function CreateCase(token As String, dossierId As Integer, casePayload As CasePayload) As Integer

        Dim id As Long = 0
        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335472) & dossierId.ToString & StringPool.GetString(-1662335597), Method.POST)
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        request.AddHeader(StringPool.GetString(-1662335155), StringPool.GetString(-1662335069))
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        ' The body is serialized without the null-ignoring settings, but the logged copy uses
        ' them. Null properties therefore appear in the request but not in the log.
        request.AddParameter(StringPool.GetString(-1662335069), JsonConvert.SerializeObject(casePayload), ParameterType.RequestBody)
        Dim response As IRestResponse = client.Execute(request)

        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335490))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335075) & JsonConvert.SerializeObject(casePayload, settings) & StringPool.GetString(-1662335000))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335007) & CInt(response.StatusCode) & StringPool.GetString(-1662335030) & response.Content & StringPool.GetString(-1662335250))

        If response.StatusCode = HttpStatusCode.Created Then
            For Each header As Parameter In response.Headers
                If header.Name = StringPool.GetString(-1662335037) Then
                    Dim idPattern As String = StringPool.GetString(-1662335022)
                    Dim idRegex As New Regex(idPattern)
                    Dim idMatch As Match = idRegex.Match(CStr(header.Value))
                    If idMatch.Success Then id = CLng(idMatch.Groups(1).Value)
                End If
            Next
        ElseIf response.StatusCode = HttpStatusCode.BadRequest Then
            LogErrorResponse(StringPool.GetString(-1662335545), String.Empty, response.Content)
        Else
            LogErrorResponse(StringPool.GetString(-1662335545), response.StatusCode, String.Empty)
        End If

        Return CInt(id)

    End Function

    ''' <summary>
    ''' Posts an EmptyPayload under the item's path, with one extra pooled query parameter beside
    ''' the token.
    ''' </summary>
    Public Function PostCaseEntry(token As String, dossierId As Integer, itemId As Long, workflowId As Long) As Integer

        Dim id As Long = 0
        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim payload As New EmptyPayload
        Dim request As New RestRequest(StringPool.GetString(-1662335472) & dossierId.ToString & StringPool.GetString(-1662335533) & itemId.ToString & StringPool.GetString(-1662330316), Method.POST)
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        request.AddQueryParameter(StringPool.GetString(-1662330363), StringPool.GetString(-1662330257))
        request.AddHeader(StringPool.GetString(-1662335155), StringPool.GetString(-1662335069))
        request.AddParameter(StringPool.GetString(-1662335069), JsonConvert.SerializeObject(payload), ParameterType.RequestBody)
        Dim response As IRestResponse = client.Execute(request)

        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662330265))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335075) & JsonConvert.SerializeObject(payload, settings) & StringPool.GetString(-1662335000))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335007) & CInt(response.StatusCode) & StringPool.GetString(-1662335030) & response.Content & StringPool.GetString(-1662335250))

        ' Only 201 with a matching header yields an id. 204 No Content is accepted without an
        ' error entry, but it returns 0 just like a failure.
        If response.StatusCode = HttpStatusCode.Created Then
            For Each header As Parameter In response.Headers
                If header.Name = StringPool.GetString(-1662335037) Then
                    Dim idPattern As String = StringPool.GetString(-1662335022)
                    Dim idRegex As New Regex(idPattern)
                    Dim idMatch As Match = idRegex.Match(CStr(header.Value))
                    If idMatch.Success Then id = CLng(idMatch.Groups(1).Value)
                End If
            Next
        ElseIf response.StatusCode = HttpStatusCode.BadRequest Then
            LogErrorResponse(StringPool.GetString(-1662330290), String.Empty, response.Content)
        ElseIf response.StatusCode = HttpStatusCode.NoContent Then
        Else
            LogErrorResponse(StringPool.GetString(-1662330290), response.StatusCode, String.Empty)
        End If

        Return CInt(id)

    End Function

    ''' <summary>
    ''' Sends a PATCH whose body is pooled text joined around partyId, built by concatenation rather
    ''' than by JSON serialization. It returns True in every case, so failures reach only the log
    ''' and result.
    ''' </summary>
    Public Function MarkAsProcessed(token As String, dossierId As Long, partyId As Long) As Boolean

        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335472) & dossierId.ToString, Method.PATCH)
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        request.AddHeader(StringPool.GetString(-1662335155), StringPool.GetString(-1662335144))
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore
        request.AddParameter(StringPool.GetString(-1662335069), StringPool.GetString(-1662330276) & partyId.ToString & StringPool.GetString(-1662330225), ParameterType.RequestBody)
        Dim response As IRestResponse = client.Execute(request)

        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662330236))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662330141) & partyId.ToString & StringPool.GetString(-1662330074))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335007) & CInt(response.StatusCode) & StringPool.GetString(-1662335030) & response.Content & StringPool.GetString(-1662335250))

        ' 200 OK is the only silent status here; unlike in the creating posts, a 201 is reported
        ' as an error.
        If response.StatusCode = HttpStatusCode.OK Then
        ElseIf response.StatusCode = HttpStatusCode.BadRequest Then
            LogErrorResponse(StringPool.GetString(-1662330051), String.Empty, response.Content)
        Else
            LogErrorResponse(StringPool.GetString(-1662330051), response.StatusCode, String.Empty)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Posts contact to a pooled dossier sub-path. id is never assigned, so the return is always 0,
    ''' and only 200 OK passes without an error entry.
    ''' </summary>
    Public Function CreateContact(token As String, dossierId As Integer, contact As NameKindRecord) As Integer

        Dim id As Long = 0
        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        Dim request As New RestRequest(StringPool.GetString(-1662335472) & dossierId.ToString & StringPool.GetString(-1662330081), Method.POST)
        request.AddQueryParameter(StringPool.GetString(-1662335483), token)
        request.AddHeader(StringPool.GetString(-1662335155), StringPool.GetString(-1662335069))
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        ' As in CreateCase, the body is serialized without the null-ignoring settings.
        request.AddParameter(StringPool.GetString(-1662335069), JsonConvert.SerializeObject(contact), ParameterType.RequestBody)
        Dim response As IRestResponse = client.Execute(request)

        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662330009))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335075) & JsonConvert.SerializeObject(contact, settings) & StringPool.GetString(-1662335000))
        System.IO.File.AppendAllText(logpath, Date.Now.ToString & StringPool.GetString(-1662335007) & CInt(response.StatusCode) & StringPool.GetString(-1662335030) & response.Content & StringPool.GetString(-1662335250))

        If response.StatusCode = HttpStatusCode.OK Then
        ElseIf response.StatusCode = HttpStatusCode.BadRequest Then
            LogErrorResponse(StringPool.GetString(-1662330039), String.Empty, response.Content)
        Else
            LogErrorResponse(StringPool.GetString(-1662330039), response.StatusCode, String.Empty)
        End If

        Return CInt(id)

    End Function

    ''' <summary>
    ''' Authenticate
    ''' </summary>
    Public Function Authenticate() As AccessToken

        ' The certificate callback, Expect100Continue and TLS 1.2 are process-wide
        ' ServicePointManager settings. This call therefore affects every later HTTPS request in
        ' the process, not only those of this instance.
        AcceptAllCertificates()
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Dim client As New RestClient(_generalSettings.ApiBaseUrl)
        ' Only the token request uses Basic authentication. Every other request carries the
        ' returned access_token in the query string.
        client.Authenticator = New HttpBasicAuthenticator(_generalSettings.ApiUser, _generalSettings.ApiPassword)

        Dim request As New RestRequest(StringPool.GetString(-1662329938), Method.POST)
        ' AddParameter without a parameter type on a POST sends these four values as form fields.
        request.AddParameter(StringPool.GetString(-1662329932), _generalSettings.Database)
        request.AddParameter(StringPool.GetString(-1662329979), _generalSettings.Server)
        request.AddParameter(StringPool.GetString(-1662333733), _generalSettings.User)
        request.AddParameter(StringPool.GetString(-1662329959), _generalSettings.Password)

        Dim response As IRestResponse = client.Execute(request)
        ' There is no status check. A failed login yields an AccessToken built from the error
        ' body, or Nothing for empty content, and callers read access_token directly.
        Return JsonConvert.DeserializeObject(Of AccessToken)(response.Content)

    End Function

    ''' <summary>
    ''' Adds a failure block to result. Callers pass either a status or a body with the other one
    ''' empty. A status adds the action and the status, and a body adds the action and the listed
    ''' errors.
    ''' </summary>
    Private Sub LogErrorResponse(action As String, ByRef statusCode As String, ByRef content As String)

        Dim errorResponse As New PagedResponse
        Dim errors As String = String.Empty
        Dim i As Integer

        If statusCode.Length > 0 Then
            result &= StringPool.GetString(-1662329882) & action & StringPool.GetString(-1662335000)
            result &= StringPool.GetString(-1662329909) & statusCode & StringPool.GetString(-1662335000)
        End If

        If content.Length > 0 Then

            ' The 400 body is read as a PagedResponse whose _embedded.errors list holds a path and
            ' a message per error. Each pair becomes one line of the errors text, and an empty
            ' list adds nothing.
            errorResponse = JsonConvert.DeserializeObject(Of PagedResponse)(content)

            If errorResponse._embedded.errors.Count() > 0 Then

                For i = 0 To errorResponse._embedded.errors.Count() - 1
                    errors = errors & errorResponse._embedded.errors(i).Path & StringPool.GetString(-1662329892) & errorResponse._embedded.errors(i).message & StringPool.GetString(-1662335000)
                Next

                result &= StringPool.GetString(-1662329901) & action & StringPool.GetString(-1662335000)
                result &= StringPool.GetString(-1662329909) & errors & StringPool.GetString(-1662335000)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Console check: authenticates, prints the token, and lists every dossier from
    ''' FetchDossierList with its id, omschrijving and aanmaakdatum. It then waits for Enter before
    ''' returning.
    ''' </summary>
    Public Sub Run()

        Console.WriteLine(StringPool.GetString(-1662330828))
        Console.WriteLine(StringPool.GetString(-1662330860))
        Console.WriteLine(String.Empty)

        Dim auth As AccessToken = Authenticate()

        Console.WriteLine(StringPool.GetString(-1662330768) & auth.access_token)
        Console.WriteLine(StringPool.GetString(-1662330860))
        Console.WriteLine(String.Empty)

        Dim dossiers As DossierList = FetchDossierList(auth.access_token)

        Console.WriteLine(StringPool.GetString(-1662330794))
        Console.WriteLine(StringPool.GetString(-1662330860))

        For Each dossier As DossierRecord In dossiers.GetDossiers()
            Console.WriteLine(StringPool.GetString(-1662330702) & dossier.id.ToString & StringPool.GetString(-1662330743) & dossier.omschrijving & StringPool.GetString(-1662330736) & dossier.aanmaakdatum)
        Next

        Console.WriteLine(String.Empty)
        Console.WriteLine(StringPool.GetString(-1662330629))
        Console.ReadLine()

    End Sub

    ''' <summary>
    ''' Drops one trailing character when it equals a pooled string, then returns the full name of
    ''' the folder above through Directory.GetParent. An empty folder makes Substring throw. A root
    ''' folder makes GetParent return Nothing, and FullName then throws.
    ''' </summary>
    Private Function GetParentDirectory(folder As String) As Object

        If folder.Substring(folder.Length - 1) = StringPool.GetString(-1662330666) Then folder = folder.Substring(0, folder.Length - 1)

        folder = System.IO.Directory.GetParent(folder).FullName

        Return folder

    End Function

    ''' <summary>
    ''' Delay pauses the program for the given number of seconds
    ''' </summary>
    ''' <param name="seconds"></param>
    ''' <remarks></remarks>
    Private Sub Delay(seconds As Integer)

        ' The loop runs from 0 to steps inclusive, so Delay(1) makes 101 sleeps of 10 ms. That is
        ' about 1.01 seconds plus the time spent handling messages. DoEvents lets pending Windows
        ' messages run during the wait.
        Dim steps As Integer = seconds * 100

        For i As Integer = 0 To steps
            System.Threading.Thread.Sleep(10)
            System.Windows.Forms.Application.DoEvents()
        Next

    End Sub

    Public Sub AcceptAllCertificates()
        ' Installs ValidateServerCertificate as the process-wide callback. Each Authenticate call
        ' installs it again.
        ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf ValidateServerCertificate)
    End Sub

    Private Function ValidateServerCertificate(sender As Object, certificate As X509Certificate, chain As X509Chain, sslPolicyErrors As SslPolicyErrors) As Boolean
        ' Accepts a server certificate only when the platform reported no SSL policy errors.
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function

End Class
