' Part of the stand-in for the talreVo job-management server (see Program.vb): the JSON API.

Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' The version-11 JSON API. A request body is {"method": NAME, "params": {...}}; every reply is
''' {"result": ..., "error": null} or {"result": null, "error": {"faultCode": N, "faultString": "..."}}.
''' Record fields are those of the program's model classes; the only field the server adds to a
''' stored record is "Exported" (the flag), which is never sent out.
''' </summary>
Public Class Api

    Public Const FaultBadRequest As Integer = 1
    Public Const FaultUnknownMethod As Integer = 2
    Public Const FaultBadParameter As Integer = 3
    Public Const FaultUnknownCompany As Integer = 4
    Public Const FaultNotFound As Integer = 5

    Private Const ExportedField As String = "Exported"

    ''' <summary>
    ''' One kind of record. Its list in each company of the data file is named after Prefix, and
    ''' its methods are Prefix followed by RetrieveExport, Retrieve, RetrieveList, Search or FlagList.
    ''' </summary>
    Private Class RecordKind
        Public Prefix As String
        Public KeyField As String
        Public SearchFields As String()
        Public DateField As String
        Public NameField As String
    End Class

    Private Shared ReadOnly Kinds As RecordKind() = {
        New RecordKind With {.Prefix = "AccRecContact", .KeyField = "AccRecContactID", .SearchFields = {"AccRecContactName", "AccRecContactID"}, .NameField = "AccRecContactName"},
        New RecordKind With {.Prefix = "AccPayContact", .KeyField = "AccPayContactID", .SearchFields = {"AccPayContactName", "AccPayContactID"}, .NameField = "AccPayContactName"},
        New RecordKind With {.Prefix = "Employee", .KeyField = "EmployeeID", .SearchFields = {"EmployeeName", "EmployeeID"}, .NameField = "EmployeeName"},
        New RecordKind With {.Prefix = "AccRecInvoice", .KeyField = "AccRecInvoiceNo", .SearchFields = {"AccRecInvoiceNo"}, .DateField = "DateIssued"},
        New RecordKind With {.Prefix = "AccRecPayment", .KeyField = "AccRecPaymentNo", .SearchFields = {"AccRecPaymentNo"}, .DateField = "DateIssued"},
        New RecordKind With {.Prefix = "AccPayInvoice", .KeyField = "AccPayReceiptID", .SearchFields = {"AccPayInvoiceNo", "AccPayReceiptNo", "AccPayReceiptID"}, .DateField = "DateIssued"},
        New RecordKind With {.Prefix = "InventoryJournal", .KeyField = "JournalNo", .SearchFields = {"JournalNo"}, .DateField = "DateIssued"}
    }

    ''' <summary>
    ''' Other names an insert may use for a field (the model classes' XML element names and the
    ''' names EmployeeInsert sends), mapped to the stored field name.
    ''' </summary>
    Private Shared ReadOnly InsertAliases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"DateOfBirth", "DOB"}, {"DateOfCommencement", "DOC"}, {"ABN", "TaxNumber"},
        {"MailPostCode", "MailPostcode"}, {"HomePostCode", "HomePostcode"}, {"Country", "HomeCountry"}
    }

    Private ReadOnly _store As DataStore

    Public Sub New(store As DataStore)
        _store = store
    End Sub

    Private Class ApiException
        Inherits Exception
        Public ReadOnly FaultCode As Integer
        Public Sub New(faultCode As Integer, message As String)
            MyBase.New(message)
            Me.FaultCode = faultCode
        End Sub
    End Class

#Region "Requests and replies"

    ''' <summary>
    ''' Checks an Authorization header against the users in the data file. Returns the user name,
    ''' or Nothing when the header is missing or the credentials are wrong.
    ''' </summary>
    Public Function Authenticate(header As String) As String
        If Not header.StartsWith("Basic ", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Dim decoded As String
        Try
            decoded = Encoding.UTF8.GetString(Convert.FromBase64String(header.Substring(6).Trim()))
        Catch ex As FormatException
            Return Nothing
        End Try
        Dim colon As Integer = decoded.IndexOf(":"c)
        If colon < 0 Then Return Nothing
        Dim name As String = decoded.Substring(0, colon)
        Dim password As String = decoded.Substring(colon + 1)
        SyncLock _store.SyncRoot
            For Each user As JObject In Section("Users")
                If String.Equals(Text(user, "UserName"), name, StringComparison.OrdinalIgnoreCase) AndAlso
                   String.Equals(Text(user, "Password"), password, StringComparison.Ordinal) Then
                    Return Text(user, "UserName")
                End If
            Next
        End SyncLock
        Return Nothing
    End Function

    ''' <summary>
    ''' Answers one request body for an authenticated user. methodName is set for the log.
    ''' </summary>
    Public Function Handle(body As String, user As String, ByRef methodName As String) As String
        Try
            Dim request As JObject
            Try
                request = DataStore.ParseObject(body)
            Catch ex As JsonException
                Throw New ApiException(FaultBadRequest, "The request body is not a JSON object.")
            End Try
            Dim methodToken As JToken = request("method")
            If methodToken Is Nothing OrElse methodToken.Type <> JTokenType.String OrElse CStr(methodToken) = "" Then
                Throw New ApiException(FaultBadRequest, "The request has no method.")
            End If
            methodName = CStr(methodToken)

            Dim params As JObject = TryCast(request("params"), JObject)
            If params Is Nothing Then
                ' An empty list is what some clients send for "no params".
                Dim list As JArray = TryCast(request("params"), JArray)
                If request("params") IsNot Nothing AndAlso request("params").Type <> JTokenType.Null AndAlso (list Is Nothing OrElse list.Count > 0) Then
                    Throw New ApiException(FaultBadRequest, "params must be an object.")
                End If
                params = New JObject()
            End If

            SyncLock _store.SyncRoot
                Return Reply(Dispatch(methodName, params, user))
            End SyncLock
        Catch ex As ApiException
            Return ErrorReply(ex.FaultCode, ex.Message)
        End Try
    End Function

    Public Shared Function Reply(result As JToken) As String
        Return New JObject(New JProperty("result", result), New JProperty("error", JValue.CreateNull())).ToString(Formatting.None)
    End Function

    Public Shared Function ErrorReply(faultCode As Integer, faultString As String) As String
        Dim fault As New JObject(New JProperty("faultCode", faultCode), New JProperty("faultString", faultString))
        Return New JObject(New JProperty("result", JValue.CreateNull()), New JProperty("error", fault)).ToString(Formatting.None)
    End Function

    Private Function Dispatch(methodName As String, params As JObject, user As String) As JToken
        Select Case methodName
            Case "VersionRetrieve"
                Dim server As JObject = SectionObject("Server")
                Return New JObject(New JProperty("VersionNumber", Text(server, "VersionNumber")), New JProperty("Country", Text(server, "Country")))

            Case "VersionSaveAccountingLinkVersion"
                Dim company As JObject = FindCompany(params, user)
                company("AccountingLinkVersion") = New JObject(
                    New JProperty("PackageType", OptionalText(params, "PackageType")),
                    New JProperty("AccountingLinkVersion", OptionalText(params, "AccountingLinkVersion")))
                _store.Save()
                Return New JValue(True)

            Case "CompanySearch"
                Dim pattern As List(Of Regex) = SearchPatterns(OptionalText(params, "Search"))
                Dim companies As New JArray()
                For Each company As JObject In Section("Companies")
                    If Not MaySee(user, CompanyId(company)) Then Continue For
                    If pattern.Count > 0 AndAlso Not Matches(pattern, Text(company, "CompanyName")) Then Continue For
                    companies.Add(New JObject(New JProperty("CompanyID", company("CompanyID")), New JProperty("CompanyName", Text(company, "CompanyName"))))
                Next
                Return companies

            Case "CustomerTotalCount"
                Return TotalCount(Records(FindCompany(params, user), "AccRecContact").Count)

            Case "SupplierTotalCount"
                Dim suppliers As Integer = 0
                For Each record As JObject In Records(FindCompany(params, user), "AccPayContact")
                    If Text(record, "Type").Contains("Supplier") Then suppliers += 1
                Next
                Return TotalCount(suppliers)

            Case "EmployeeTotalCount"
                Return TotalCount(Records(FindCompany(params, user), "Employee").Count)

            Case "TaxCodeSearch"
                Dim company As JObject = FindCompany(params, user)
                Dim pattern As List(Of Regex) = SearchPatterns(OptionalText(params, "Search"))
                Dim codes As New JArray()
                For Each code As JObject In Records(company, "TaxCode")
                    If pattern.Count = 0 OrElse Matches(pattern, Text(code, "TaxName")) Then codes.Add(code.DeepClone())
                Next
                Return codes

            Case "CustomerGroupRetrieve"
                Dim company As JObject = FindCompany(params, user)
                Dim groupId As String = RequiredText(params, "CustomerGroupID")
                For Each group As JObject In Records(company, "CustomerGroup")
                    If SameId(Text(group, "CustomerGroupID"), groupId) Then Return group.DeepClone()
                Next
                Throw New ApiException(FaultNotFound, "Customer group " & groupId & " not found.")

            Case "EmployeeInsert"
                Return Insert(KindOf("Employee"), params, user, "EmployeeDetails")
            Case "AccRecContactInsert"
                Return Insert(KindOf("AccRecContact"), params, user, "AccRecContactDetails")
            Case "AccPayContactInsert"
                Return Insert(KindOf("AccPayContact"), params, user, "AccPayContactDetails")
        End Select

        For Each kind As RecordKind In Kinds
            If Not methodName.StartsWith(kind.Prefix, StringComparison.Ordinal) Then Continue For
            Select Case methodName.Substring(kind.Prefix.Length)
                Case "RetrieveExport"
                    Dim found As New JArray()
                    For Each record As JObject In Records(FindCompany(params, user), kind.Prefix)
                        If Not IsTrue(record(ExportedField)) Then found.Add(PublicCopy(record))
                    Next
                    Return found
                Case "Retrieve"
                    Dim company As JObject = FindCompany(params, user)
                    Dim id As String = RequiredText(params, kind.Prefix & "ID")
                    Dim record As JObject = FindRecord(company, kind, id)
                    If record Is Nothing Then Throw New ApiException(FaultNotFound, kind.Prefix & " " & id & " not found.")
                    Return PublicCopy(record)
                Case "RetrieveList"
                    Dim company As JObject = FindCompany(params, user)
                    Dim found As New JArray()
                    Dim seen As New List(Of JObject)
                    For Each id As String In RequiredList(params, kind.Prefix & "IDs")
                        Dim record As JObject = FindRecord(company, kind, id)
                        If record IsNot Nothing AndAlso Not seen.Contains(record) Then
                            seen.Add(record)
                            found.Add(PublicCopy(record))
                        End If
                    Next
                    Return found
                Case "Search"
                    Return Search(FindCompany(params, user), kind, params)
                Case "FlagList"
                    Dim company As JObject = FindCompany(params, user)
                    Dim toFlag As New List(Of JObject)
                    For Each id As String In RequiredList(params, kind.Prefix & "IDs")
                        Dim record As JObject = FindRecord(company, kind, id)
                        If record Is Nothing Then Throw New ApiException(FaultNotFound, kind.Prefix & " " & id & " not found; nothing flagged.")
                        toFlag.Add(record)
                    Next
                    For Each record As JObject In toFlag
                        record(ExportedField) = True
                    Next
                    _store.Save()
                    Return New JValue(True)
            End Select
        Next

        Throw New ApiException(FaultUnknownMethod, "Unknown method: " & methodName)
    End Function

#End Region

#Region "Records"

    Private Function Search(company As JObject, kind As RecordKind, params As JObject) As JArray
        Dim patterns As List(Of Regex) = SearchPatterns(OptionalText(params, "Search"))
        Dim startDate As Date? = OptionalDate(params, "StartDate")
        Dim endDate As Date? = OptionalDate(params, "EndDate")
        If (startDate.HasValue Or endDate.HasValue) AndAlso kind.DateField Is Nothing Then
            Throw New ApiException(FaultBadParameter, kind.Prefix & " records cannot be searched by date.")
        End If

        Dim found As New JArray()
        For Each record As JObject In Records(company, kind.Prefix)
            If patterns.Count > 0 Then
                Dim hit As Boolean = False
                For Each field As String In kind.SearchFields
                    If Matches(patterns, Text(record, field)) Then hit = True
                Next
                If Not hit Then Continue For
            End If
            If startDate.HasValue Or endDate.HasValue Then
                Dim issued As Date? = ParseDate(Text(record, kind.DateField))
                If Not issued.HasValue Then Continue For
                If startDate.HasValue AndAlso issued.Value < startDate.Value Then Continue For
                If endDate.HasValue AndAlso issued.Value > endDate.Value Then Continue For
            End If
            found.Add(PublicCopy(record))
        Next
        Return found
    End Function

    ''' <summary>
    ''' Stores a new record from the Details object of an insert and returns its new ID. An
    ''' "Export" of "1" stores the record as already exported (it came from the accounting
    ''' package, so it is not offered back to it).
    ''' </summary>
    Private Function Insert(kind As RecordKind, params As JObject, user As String, detailsName As String) As JToken
        Dim company As JObject = FindCompany(params, user)
        Dim details As JObject = TryCast(params(detailsName), JObject)
        If details Is Nothing Then Throw New ApiException(FaultBadParameter, detailsName & " is required.")

        Dim list As JArray = Records(company, kind.Prefix, True)
        Dim nextId As Integer = 1
        For Each existing As JObject In list
            Dim number As Integer
            If Integer.TryParse(Text(existing, kind.KeyField), number) AndAlso number >= nextId Then nextId = number + 1
        Next

        Dim record As New JObject(New JProperty(kind.KeyField, nextId.ToString(CultureInfo.InvariantCulture)))
        For Each field As JProperty In details.Properties()
            Dim name As String = field.Name
            If InsertAliases.ContainsKey(name) Then name = InsertAliases(name)
            If name = "CompanyName" Then name = kind.NameField
            If name = kind.KeyField OrElse name = "Export" OrElse name = ExportedField Then Continue For
            record(name) = field.Value.DeepClone()
        Next
        If Text(record, kind.NameField).Trim() = "" Then Throw New ApiException(FaultBadParameter, detailsName & "." & kind.NameField & " is required.")
        If kind.Prefix = "AccPayContact" AndAlso Text(record, "Type") = "" Then record("Type") = "Supplier"
        record(ExportedField) = IsTrue(details("Export"))

        list.Add(record)
        _store.Save()
        Return New JValue(nextId.ToString(CultureInfo.InvariantCulture))
    End Function

    Private Shared Function FindRecord(company As JObject, kind As RecordKind, id As String) As JObject
        For Each record As JObject In Records(company, kind.Prefix)
            If SameId(Text(record, kind.KeyField), id) Then Return record
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A company's list of one kind of record; an absent list reads as empty.
    ''' </summary>
    Private Shared Function Records(company As JObject, name As String, Optional create As Boolean = False) As JArray
        Dim list As JArray = TryCast(company(name), JArray)
        If list Is Nothing Then
            list = New JArray()
            If create Then company(name) = list
        End If
        Return list
    End Function

    Private Shared Function PublicCopy(record As JObject) As JObject
        Dim copy As JObject = DirectCast(record.DeepClone(), JObject)
        copy.Remove(ExportedField)
        Return copy
    End Function

    Private Shared Function KindOf(prefix As String) As RecordKind
        For Each kind As RecordKind In Kinds
            If kind.Prefix = prefix Then Return kind
        Next
        Throw New ArgumentException(prefix)
    End Function

    Private Shared Function TotalCount(count As Integer) As JObject
        Return New JObject(New JProperty("TotalCount", count))
    End Function

    ''' <summary>
    ''' Compares IDs as the program sends them: "SUP12", "CON12" and "12" are all 12, and
    ''' "IJ000042" is 42. IDs without digits compare as text, ignoring case.
    ''' </summary>
    Private Shared Function SameId(stored As String, requested As String) As Boolean
        Return NormalId(stored) = NormalId(requested)
    End Function

    Private Shared Function NormalId(id As String) As String
        Dim digits As String = Regex.Replace(id, "[^0-9]", "")
        If digits = "" Then Return id.Trim().ToUpperInvariant()
        digits = digits.TrimStart("0"c)
        Return If(digits = "", "0", digits)
    End Function

#End Region

#Region "Companies and users"

    Private Function FindCompany(params As JObject, user As String) As JObject
        Dim idText As String = RequiredText(params, "CompanyID")
        Dim id As Integer
        If Not Integer.TryParse(idText, NumberStyles.Integer, CultureInfo.InvariantCulture, id) Then
            Throw New ApiException(FaultBadParameter, "CompanyID must be a number, not '" & idText & "'.")
        End If
        For Each company As JObject In Section("Companies")
            If CompanyId(company) = id AndAlso MaySee(user, id) Then Return company
        Next
        Throw New ApiException(FaultUnknownCompany, "Company " & id & " not found.")
    End Function

    Private Shared Function CompanyId(company As JObject) As Integer
        Dim id As Integer
        Integer.TryParse(Text(company, "CompanyID"), id)
        Return id
    End Function

    ''' <summary>
    ''' A user sees every company unless the data file gives the user a CompanyIDs list.
    ''' </summary>
    Private Function MaySee(userName As String, companyId As Integer) As Boolean
        For Each user As JObject In Section("Users")
            If Not String.Equals(Text(user, "UserName"), userName, StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim allowed As JArray = TryCast(user("CompanyIDs"), JArray)
            If allowed Is Nothing Then Return True
            For Each id As JToken In allowed
                If id.ToString() = companyId.ToString(CultureInfo.InvariantCulture) Then Return True
            Next
            Return False
        Next
        Return False
    End Function

    Private Function Section(name As String) As JArray
        Dim list As JArray = TryCast(_store.Root(name), JArray)
        Return If(list, New JArray())
    End Function

    Private Function SectionObject(name As String) As JObject
        Dim obj As JObject = TryCast(_store.Root(name), JObject)
        Return If(obj, New JObject())
    End Function

#End Region

#Region "Parameters and values"

    ''' <summary>
    ''' A field's value as text: "" when absent or null, numbers in invariant form.
    ''' </summary>
    Private Shared Function Text(record As JObject, field As String) As String
        Dim token As JToken = record(field)
        If token Is Nothing OrElse token.Type = JTokenType.Null Then Return ""
        If TypeOf token Is JValue Then Return Convert.ToString(DirectCast(token, JValue).Value, CultureInfo.InvariantCulture)
        Return token.ToString(Formatting.None)
    End Function

    Private Shared Function OptionalText(params As JObject, name As String) As String
        Return Text(params, name)
    End Function

    Private Shared Function RequiredText(params As JObject, name As String) As String
        Dim value As String = Text(params, name).Trim()
        If value = "" Then Throw New ApiException(FaultBadParameter, name & " is required.")
        Return value
    End Function

    ''' <summary>
    ''' An ID list: a JSON array of strings or numbers, or one string with IDs separated by "|".
    ''' </summary>
    Private Shared Function RequiredList(params As JObject, name As String) As List(Of String)
        Dim ids As New List(Of String)
        Dim token As JToken = params(name)
        If TypeOf token Is JArray Then
            For Each item As JToken In DirectCast(token, JArray)
                If item.Type <> JTokenType.Null AndAlso item.ToString().Trim() <> "" Then ids.Add(item.ToString().Trim())
            Next
        ElseIf token IsNot Nothing AndAlso token.Type <> JTokenType.Null Then
            For Each item As String In token.ToString().Split("|"c)
                If item.Trim() <> "" Then ids.Add(item.Trim())
            Next
        End If
        If ids.Count = 0 Then Throw New ApiException(FaultBadParameter, name & " is required.")
        Return ids
    End Function

    Private Shared Function OptionalDate(params As JObject, name As String) As Date?
        Dim value As String = Text(params, name).Trim()
        If value = "" Then Return Nothing
        Dim parsed As Date? = ParseDate(value)
        If Not parsed.HasValue Then Throw New ApiException(FaultBadParameter, name & " '" & value & "' is not a date (yyyy-MM-dd).")
        Return parsed
    End Function

    Private Shared ReadOnly DateFormats As String() = {"yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-dd HH:mm:ss", "yyyy/MM/dd", "dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "d-M-yyyy"}

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        If Date.TryParseExact(value.Trim(), DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then Return parsed.Date
        Return Nothing
    End Function

    Private Shared Function IsTrue(token As JToken) As Boolean
        If token Is Nothing OrElse token.Type = JTokenType.Null Then Return False
        If token.Type = JTokenType.Boolean Then Return CBool(token)
        Dim value As String = token.ToString().Trim()
        Return value = "1" OrElse String.Equals(value, "true", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Turns a Search value into patterns: alternatives are separated by "|", and each is an
    ''' SQL LIKE pattern ("%" any run of characters, "_" one character), matched whole and
    ''' ignoring case. An empty Search gives no patterns, which matches everything.
    ''' </summary>
    Private Shared Function SearchPatterns(search As String) As List(Of Regex)
        Dim patterns As New List(Of Regex)
        For Each alternative As String In search.Split("|"c)
            Dim likeText As String = alternative.Trim()
            If likeText = "" Then Continue For
            Dim expression As New StringBuilder("^")
            For Each c As Char In likeText
                Select Case c
                    Case "%"c
                        expression.Append(".*")
                    Case "_"c
                        expression.Append(".")
                    Case Else
                        expression.Append(Regex.Escape(c.ToString()))
                End Select
            Next
            expression.Append("$")
            patterns.Add(New Regex(expression.ToString(), RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.CultureInvariant))
        Next
        Return patterns
    End Function

    Private Shared Function Matches(patterns As List(Of Regex), value As String) As Boolean
        For Each pattern As Regex In patterns
            If pattern.IsMatch(value) Then Return True
        Next
        Return False
    End Function

#End Region

End Class
