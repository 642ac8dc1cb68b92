' Part of the stand-in for QuickBooks' qbXML request processor (see RequestProcessor2.vb).
' The company file and the answering of qbXML requests from it, generically by request name:
' XQueryRq returns stored XRet elements, XAddRq stores a new XRet, XModRq updates one.
' The company file is plain XML: a root element holding <HostRet> (the host entry), <CompanyRet>
' (the company) and one container element per kind of record (<Account>, <Item>, <Customer>,
' <Invoice>, ...), each holding that kind's records as their qbXML XRet elements.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.Linq

Namespace Interop.QBXMLRP2

    ''' <summary>A qbXML error status, answered as the request's statusCode/statusMessage.</summary>
    Friend Class QBStatusException
        Inherits Exception
        Public ReadOnly Code As String
        Public Sub New(code As String, message As String)
            MyBase.New(message)
            Me.Code = code
        End Sub
    End Class

    Friend Class QBCompany
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        Private Shared ReadOnly EntityKinds As String() = {"Customer", "Vendor", "Employee", "OtherName"}
        ' Kinds whose records carry TxnID (everything else is a list record with ListID).
        Private Shared ReadOnly TxnKinds As String() = {"Invoice", "CreditMemo", "Bill", "VendorCredit", "JournalEntry",
            "ReceivePayment", "SalesReceipt", "Estimate", "SalesOrder", "PurchaseOrder", "Check", "Deposit",
            "BillPaymentCheck", "BillPaymentCreditCard", "CreditCardCharge", "CreditCardCredit", "ItemReceipt",
            "InventoryAdjustment", "TimeTracking", "Charge", "StatementCharge", "ARRefundCreditCard", "Transfer"}
        ' List kinds whose records have FullName and Sublevel (they may have a parent).
        Private Shared ReadOnly TreeKinds As String() = {"Customer", "Account", "Class", "CustomerType", "VendorType", "JobType"}

        Private ReadOnly filePath As String
        Private ReadOnly doc As XDocument
        Private changed As Boolean

        Public Shared Function DefaultPath() As String
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "QuickBooks", "company.xml")
        End Function

        Public Sub New(companyFile As String)
            filePath = companyFile
            If Not File.Exists(companyFile) Then
                Throw New Exception("Could not start QuickBooks. The company file """ & companyFile & """ was not found.")
            End If
            Try
                doc = XDocument.Load(companyFile)
            Catch ex As Exception
                Throw New Exception("Could not start QuickBooks. The company file """ & companyFile & """ could not be opened: " & ex.Message)
            End Try
        End Sub

        ' ---------------------------------------------------------------- request / reply

        Public Function Process(request As String) As String
            Dim req As XDocument = Nothing
            Dim replies As New List(Of XElement)
            Try
                Dim settings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore, .XmlResolver = Nothing}
                Using sr As New StringReader(If(request, "").TrimStart()), xr As XmlReader = XmlReader.Create(sr, settings)
                    req = XDocument.Load(xr)
                End Using
            Catch ex As Exception
                req = Nothing
            End Try
            Dim msgs As XElement = If(req Is Nothing OrElse req.Root Is Nothing, Nothing, req.Root.Element("QBXMLMsgsRq"))
            If msgs Is Nothing Then
                ' Unreadable: answer every request name that can be seen with a parse error.
                Dim names = Regex.Matches(If(request, ""), "<([A-Za-z0-9]+)Rq[\s>/]").Cast(Of Match)().
                    Select(Function(m) m.Groups(1).Value).Where(Function(n) n <> "QBXMLMsgs").Distinct().ToList()
                If names.Count = 0 Then Throw New Exception("QuickBooks found an error when parsing the provided XML text stream.")
                For Each n In names
                    replies.Add(Status(n & "Rs", "-1", "Error", "QuickBooks found an error when parsing the provided XML text stream."))
                Next
                Return Reply(replies)
            End If
            CheckVersion(req)
            Dim stopOnError As Boolean = CStr(msgs.Attribute("onError")) <> "continueOnError"
            For Each rq In msgs.Elements()
                Dim rs As XElement = Answer(rq)
                If rq.Attribute("requestID") IsNot Nothing Then
                    rs.ReplaceAttributes(New XAttribute("requestID", rq.Attribute("requestID").Value), rs.Attributes().ToList())
                End If
                replies.Add(rs)
                If stopOnError AndAlso CStr(rs.Attribute("statusSeverity")) = "Error" Then Exit For
            Next
            If changed Then doc.Save(filePath)
            Return Reply(replies)
        End Function

        Private Shared Function Reply(replies As List(Of XElement)) As String
            Dim x As New XElement("QBXML", New XElement("QBXMLMsgsRs", replies))
            Return "<?xml version=""1.0"" ?>" & x.ToString(SaveOptions.DisableFormatting)
        End Function

        Private Shared Function Status(rsName As String, code As String, severity As String, message As String, Optional rets As IEnumerable(Of XElement) = Nothing) As XElement
            Dim rs As New XElement(rsName, New XAttribute("statusCode", code), New XAttribute("statusSeverity", severity), New XAttribute("statusMessage", message))
            If rets IsNot Nothing Then rs.Add(rets)
            Return rs
        End Function

        Private Shared Function Ok(rsName As String, rets As IEnumerable(Of XElement)) As XElement
            Return Status(rsName, "0", "Info", "Status OK", rets)
        End Function

        ''' <summary>A requested qbXML version above the highest the host entry lists is refused.</summary>
        Private Sub CheckVersion(req As XDocument)
            Dim pi = req.Nodes().OfType(Of XProcessingInstruction)().FirstOrDefault(Function(p) p.Target = "qbxml")
            If pi Is Nothing Then Return
            Dim m = Regex.Match(pi.Data, "version\s*=\s*[""']([^""']*)[""']")
            Dim wanted As Double
            If Not m.Success OrElse Not Double.TryParse(m.Groups(1).Value, NumberStyles.Float, Inv, wanted) Then Return
            Dim host = doc.Root.Element("HostRet")
            If host Is Nothing Then Return
            Dim highest = host.Elements("SupportedQBXMLVersion").Select(Function(v) Num(v.Value)).DefaultIfEmpty(0).Max()
            If wanted > highest + 0.0001 Then
                Throw New Exception("The version of QBXML that was requested is not supported or is unknown.")
            End If
        End Sub

        Private Function Answer(rq As XElement) As XElement
            Dim name As String = rq.Name.LocalName
            Dim op As String = If(name.EndsWith("Rq"), name.Substring(0, name.Length - 2), name)
            Dim rsName As String = op & "Rs"
            Try
                If op = "HostQuery" Then Return Ok(rsName, Own("HostRet"))
                If op = "CompanyQuery" Then Return Ok(rsName, Own("CompanyRet"))
                If Not name.EndsWith("Rq") Then Throw New QBStatusException("1030", "This request is not supported by this implementation.")
                If op.EndsWith("Query") Then Return Query(op.Substring(0, op.Length - 5), rq, rsName)
                If op.EndsWith("Add") Then Return Add(op.Substring(0, op.Length - 3), rq.Element(op), rsName)
                If op.EndsWith("Mod") Then Return Modify(op.Substring(0, op.Length - 3), rq.Element(op), rsName)
                Throw New QBStatusException("1030", "This request is not supported by this implementation.")
            Catch ex As QBStatusException
                Return Status(rsName, ex.Code, "Error", ex.Message)
            End Try
        End Function

        Private Function Own(entry As String) As IEnumerable(Of XElement)
            Dim e = doc.Root.Element(entry)
            If e Is Nothing Then Throw New QBStatusException("1000", "There has been an internal error when processing the request.")
            Return {New XElement(e)}
        End Function

        ' ---------------------------------------------------------------- records and kinds

        Private Shared Function IsTxnKind(kind As String) As Boolean
            Return TxnKinds.Contains(kind)
        End Function

        ''' <summary>The container(s) a kind of record is kept in: all items under Item, all terms under Terms.</summary>
        Private Shared Function Containers(kind As String) As String()
            If kind = "Entity" Then Return EntityKinds
            If kind.StartsWith("Item") AndAlso kind <> "ItemReceipt" Then Return {"Item"}
            If kind.EndsWith("Terms") Then Return {"Terms"}
            Return {kind}
        End Function

        Private Function Container(name As String, create As Boolean) As XElement
            Dim c = doc.Root.Element(name)
            If c Is Nothing AndAlso create Then
                c = New XElement(name)
                doc.Root.Add(c)
            End If
            Return c
        End Function

        Private Function KindRecords(kind As String) As List(Of XElement)
            Dim conts = Containers(kind)
            Dim all = conts.Select(Function(c) Container(c, False)).Where(Function(c) c IsNot Nothing).SelectMany(Function(c) c.Elements())
            If conts.Length = 1 AndAlso conts(0) <> kind Then all = all.Where(Function(r) r.Name.LocalName = kind & "Ret")
            Return all.ToList()
        End Function

        Private Shared Function Val(e As XElement, child As String) As String
            If e Is Nothing Then Return ""
            Dim c = e.Element(child)
            Return If(c Is Nothing, "", c.Value)
        End Function

        Private Shared Function FullNameOf(r As XElement) As String
            Dim f = Val(r, "FullName")
            Return If(f <> "", f, Val(r, "Name"))
        End Function

        Private Shared Function IdOf(r As XElement) As String
            Dim id = Val(r, "ListID")
            Return If(id <> "", id, Val(r, "TxnID"))
        End Function

        Private Shared Function Same(a As String, b As String) As Boolean
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function IsTrue(s As String) As Boolean
            Return Same(s, "true") OrElse s = "1"
        End Function

        Private Shared Function Num(s As String, Optional dflt As Double = 0) As Double
            Dim d As Double
            If Double.TryParse(s, NumberStyles.Any, Inv, d) Then Return d
            Return dflt
        End Function

        Private Shared Function Money(d As Double) As String
            Return Math.Round(CDec(d), 2, MidpointRounding.AwayFromZero).ToString("0.00", Inv)
        End Function

        Private Function Find(kind As String, listID As String, fullName As String) As XElement
            Dim recs = KindRecords(kind)
            If listID <> "" Then Return recs.FirstOrDefault(Function(r) IdOf(r) = listID)
            Return recs.FirstOrDefault(Function(r) Same(FullNameOf(r), fullName))
        End Function

        Private Function FindTxn(txnID As String) As XElement
            If txnID = "" Then Return Nothing
            Return doc.Root.Elements().SelectMany(Function(c) c.Elements()).FirstOrDefault(Function(r) Val(r, "TxnID") = txnID)
        End Function

        Private Function NextCounter() As Long
            Dim n As Long = CLng(Num(CStr(doc.Root.Attribute("nextID")), 1))
            doc.Root.SetAttributeValue("nextID", n + 1)
            Return n
        End Function

        Private Shared Function UnixNow() As Long
            Return CLng((DateTime.UtcNow - New DateTime(1970, 1, 1)).TotalSeconds)
        End Function

        Private Function NewListID() As String
            Return (&H80000000L + NextCounter()).ToString("X8") & "-" & UnixNow()
        End Function

        Private Function NewTxnID() As String
            Return NextCounter().ToString("X") & "-" & UnixNow()
        End Function

        Private Shared Function Timestamp() As String
            Return DateTime.Now.ToString("yyyy-MM-ddTHH:mm:sszzz", Inv)
        End Function

        Private Shared Function NextEditSequence(old As String) As String
            Return Math.Max(UnixNow(), CLng(Num(old, 0)) + 1).ToString(Inv)
        End Function

        Private Shared Sub Touch(r As XElement)
            r.SetElementValue("TimeModified", Timestamp())
            r.SetElementValue("EditSequence", NextEditSequence(Val(r, "EditSequence")))
        End Sub

        ' ---------------------------------------------------------------- query

        Private Function Query(kind As String, rq As XElement, rsName As String) As XElement
            Dim found As New List(Of XElement)
            For Each r In KindRecords(kind)
                If Matches(r, rq, kind) Then found.Add(Shape(r, rq, kind))
            Next
            Dim max As Double = Num(Val(rq, "MaxReturned"), -1)
            If max >= 0 AndAlso found.Count > max Then found = found.Take(CInt(max)).ToList()
            If found.Count = 0 Then Return Status(rsName, "1", "Info", "A query request did not find a matching object in QuickBooks")
            Return Ok(rsName, found)
        End Function

        Private Shared Function Values(rq As XElement, name As String) As List(Of String)
            Return rq.Elements(name).Select(Function(e) e.Value).ToList()
        End Function

        Private Shared Function MatchText(value As String, criterion As String, wanted As String) As Boolean
            Dim v = value.ToLowerInvariant(), w = wanted.ToLowerInvariant()
            Select Case criterion
                Case "StartsWith" : Return v.StartsWith(w)
                Case "EndsWith" : Return v.EndsWith(w)
                Case "Contains" : Return v.Contains(w)
                Case Else : Return v = w
            End Select
        End Function

        Private Shared Function InRange(value As String, from As String, upTo As String) As Boolean
            ' Dates and date-times compare as text, cut to the filter's length (a To date includes its day).
            If from <> "" AndAlso String.CompareOrdinal(Cut(value, from.Length), from) < 0 Then Return False
            If upTo <> "" AndAlso String.CompareOrdinal(Cut(value, upTo.Length), upTo) > 0 Then Return False
            Return True
        End Function

        Private Shared Function Cut(s As String, n As Integer) As String
            Return If(s.Length > n, s.Substring(0, n), s)
        End Function

        Private Shared Function RefMatches(refEl As XElement, filter As XElement) As Boolean
            If refEl Is Nothing Then Return False
            Dim full = Val(refEl, "FullName")
            For Each f In filter.Elements()
                Select Case f.Name.LocalName
                    Case "ListID", "ListIDWithChildren" : If Val(refEl, "ListID") = f.Value Then Return True
                    Case "FullName" : If Same(full, f.Value) Then Return True
                    Case "FullNameWithChildren"
                        If Same(full, f.Value) OrElse full.StartsWith(f.Value & ":", StringComparison.OrdinalIgnoreCase) Then Return True
                End Select
            Next
            Return False
        End Function

        Private Function Matches(r As XElement, rq As XElement, kind As String) As Boolean
            Dim ids = Values(rq, "ListID").Concat(Values(rq, "TxnID")).ToList()
            If ids.Count > 0 AndAlso Not ids.Contains(IdOf(r)) Then Return False
            Dim names = Values(rq, "FullName")
            If names.Count > 0 AndAlso Not names.Any(Function(n) Same(n, FullNameOf(r))) Then Return False
            Dim refs = Values(rq, "RefNumber")
            If refs.Count > 0 AndAlso Not refs.Any(Function(n) Same(n, Val(r, "RefNumber"))) Then Return False
            If ids.Count = 0 AndAlso names.Count = 0 AndAlso r.Element("IsActive") IsNot Nothing Then
                Dim active = IsTrue(Val(r, "IsActive"))
                Select Case Val(rq, "ActiveStatus")
                    Case "All"
                    Case "InactiveOnly" : If active Then Return False
                    Case Else : If Not active Then Return False
                End Select
            End If
            Dim nf = rq.Element("NameFilter")
            If nf IsNot Nothing AndAlso Not MatchText(FullNameOf(r), Val(nf, "MatchCriterion"), Val(nf, "Name")) Then Return False
            Dim nr = rq.Element("NameRangeFilter")
            If nr IsNot Nothing AndAlso Not InRange(FullNameOf(r).ToLowerInvariant(), Val(nr, "FromName").ToLowerInvariant(), Val(nr, "ToName").ToLowerInvariant()) Then Return False
            Dim rf = rq.Element("RefNumberFilter")
            If rf IsNot Nothing AndAlso Not MatchText(Val(r, "RefNumber"), Val(rf, "MatchCriterion"), Val(rf, "RefNumber")) Then Return False
            Dim rr = rq.Element("RefNumberRangeFilter")
            If rr IsNot Nothing AndAlso Not InRange(Val(r, "RefNumber"), Val(rr, "FromRefNumber"), Val(rr, "ToRefNumber")) Then Return False
            Dim ef = rq.Element("EntityFilter")
            If ef IsNot Nothing Then
                Dim entityRef = r.Elements().FirstOrDefault(Function(e) e.Name.LocalName = "CustomerRef" OrElse e.Name.LocalName = "VendorRef" OrElse e.Name.LocalName.EndsWith("EntityRef"))
                If Not RefMatches(entityRef, ef) Then Return False
            End If
            Dim af = rq.Element("AccountFilter")
            If af IsNot Nothing AndAlso Not r.Elements().Any(Function(e) e.Name.LocalName.EndsWith("AccountRef") AndAlso RefMatches(e, af)) Then Return False
            Dim tf = rq.Element("TxnDateRangeFilter")
            If tf IsNot Nothing AndAlso Not InRange(Val(r, "TxnDate"), Val(tf, "FromTxnDate"), Val(tf, "ToTxnDate")) Then Return False
            Dim mf = rq.Element("ModifiedDateRangeFilter")
            If mf IsNot Nothing AndAlso Not InRange(Val(r, "TimeModified"), Val(mf, "FromModifiedDate"), Val(mf, "ToModifiedDate")) Then Return False
            Dim types = Values(rq, "AccountType")
            If types.Count > 0 AndAlso Not types.Any(Function(t) Same(t, Val(r, "AccountType"))) Then Return False
            Select Case Val(rq, "PaidStatus")
                Case "PaidOnly" : If Not IsTrue(Val(r, "IsPaid")) Then Return False
                Case "NotPaidOnly" : If IsTrue(Val(r, "IsPaid")) Then Return False
            End Select
            If kind = "DataExtDef" Then
                Dim owners = Values(rq, "OwnerID")
                If owners.Count > 0 AndAlso Not owners.Any(Function(o) Same(o, Val(r, "OwnerID"))) Then Return False
            End If
            Return True
        End Function

        Private Shared Function IsLineName(n As String) As Boolean
            Return n.EndsWith("LineRet") OrElse n.EndsWith("LineGroupRet") OrElse n.EndsWith("Line") OrElse n = "AppliedToTxnRet"
        End Function

        ''' <summary>The copy of a record a query returns: lines only with IncludeLineItems, data
        ''' extensions only of the OwnerIDs asked for, only IncludeRetElement fields if any are named.</summary>
        Private Function Shape(r As XElement, rq As XElement, kind As String) As XElement
            Dim c As New XElement(r)
            If IsTxnKind(kind) AndAlso Not IsTrue(Val(rq, "IncludeLineItems")) Then
                c.Elements().Where(Function(e) IsLineName(e.Name.LocalName)).Remove()
            End If
            If kind <> "DataExtDef" Then
                Dim owners = Values(rq, "OwnerID")
                c.Descendants("DataExtRet").Where(Function(d) Not owners.Any(Function(o) Same(o, Val(d, "OwnerID")))).Remove()
            End If
            Dim incl = Values(rq, "IncludeRetElement")
            If incl.Count > 0 Then c.Elements().Where(Function(e) Not incl.Contains(e.Name.LocalName) AndAlso e.Name.LocalName <> "DataExtRet").Remove()
            Return c
        End Function

        ' ---------------------------------------------------------------- add

        Private Function Add(kind As String, body As XElement, rsName As String) As XElement
            If body Is Nothing Then Throw New QBStatusException("-1", "QuickBooks found an error when parsing the provided XML text stream: " & kind & "Add is missing.")
            If kind = "DataExt" Then Return Ok(rsName, {SetDataExt(body)})
            Dim ret As New XElement(kind & "Ret")
            Dim now = Timestamp()
            Dim applied As New List(Of KeyValuePair(Of XElement, Double))
            If kind = "DataExtDef" Then
                If KindRecords(kind).Any(Function(d) Same(Val(d, "OwnerID"), Val(body, "OwnerID")) AndAlso Same(Val(d, "DataExtName"), Val(body, "DataExtName"))) Then
                    Throw New QBStatusException("3100", "The name """ & Val(body, "DataExtName") & """ of the list element is already in use.")
                End If
                ret.Add(New XElement("OwnerID", Val(body, "OwnerID")), New XElement("DataExtID", NextCounter()))
                ret.Add(body.Elements().Where(Function(e) e.Name.LocalName <> "OwnerID").Select(Function(e) New XElement(e)))
            ElseIf IsTxnKind(kind) Then
                ret.Add(New XElement("TxnID", NewTxnID()), New XElement("TimeCreated", now), New XElement("TimeModified", now),
                        New XElement("EditSequence", UnixNow()), New XElement("TxnNumber", NextCounter()))
                For Each child In body.Elements()
                    Dim n = child.Name.LocalName
                    If n.EndsWith("LineAdd") OrElse n.EndsWith("LineGroupAdd") OrElse n.EndsWith("Line") Then
                        ret.Add(MakeLine(child, If(n.EndsWith("Add"), n.Substring(0, n.Length - 3) & "Ret", n)))
                    ElseIf n = "AppliedToTxnAdd" Then
                        Dim target = FindTxn(Val(child, "TxnID"))
                        If target Is Nothing Then Throw New QBStatusException("3120", "Object """ & Val(child, "TxnID") & """ specified in the request cannot be found.")
                        Dim amount = Num(Val(child, "PaymentAmount"))
                        applied.Add(New KeyValuePair(Of XElement, Double)(target, amount))
                        Dim a As New XElement("AppliedToTxnRet", New XElement("TxnID", Val(target, "TxnID")),
                            New XElement("TxnType", target.Name.LocalName.Replace("Ret", "")), New XElement("TxnDate", Val(target, "TxnDate")),
                            New XElement("RefNumber", Val(target, "RefNumber")), New XElement("BalanceRemaining", "0.00"), New XElement("Amount", Money(amount)))
                        a.Add(child.Elements().Where(Function(e) e.Name.LocalName <> "TxnID" AndAlso e.Name.LocalName <> "PaymentAmount").Select(Function(e) New XElement(e)))
                        ret.Add(a)
                    Else
                        ret.Add(New XElement(child))
                    End If
                Next
            Else
                ret.Add(New XElement("ListID", NewListID()), New XElement("TimeCreated", now), New XElement("TimeModified", now),
                        New XElement("EditSequence", UnixNow()))
                If body.Element("Name") Is Nothing Then ret.Add(New XElement("Name", EntryName(kind, body)))
                For Each child In body.Elements()
                    If child.Name.LocalName = "IsActive" Then
                        ret.Add(New XElement("IsActive", If(IsTrue(child.Value), "true", "false")))
                    Else
                        ret.Add(New XElement(child))
                    End If
                Next
                If ret.Element("IsActive") Is Nothing Then ret.Element("Name").AddAfterSelf(New XElement("IsActive", "true"))
            End If
            ResolveRefs(ret, kind)
            If Not IsTxnKind(kind) AndAlso kind <> "DataExtDef" Then SetName(ret, kind)
            If kind = "ReceivePayment" Then
                Dim sum = applied.Sum(Function(p) p.Value)
                If Num(Val(ret, "TotalAmount")) = 0 AndAlso sum <> 0 Then SetTotal(ret, "TotalAmount", Money(sum))
            End If
            ComputeTotals(kind, ret)
            ' Payments reduce the balance of the transactions they are applied to.
            Dim i As Integer = 0
            For Each p In applied
                p.Key.SetElementValue("AppliedAmount", Money(Num(Val(p.Key, "AppliedAmount")) - p.Value))
                ComputeTotals(p.Key.Name.LocalName.Replace("Ret", ""), p.Key)
                Touch(p.Key)
                Dim bal = Val(p.Key, "BalanceRemaining")
                ret.Elements("AppliedToTxnRet").ElementAt(i).SetElementValue("BalanceRemaining", If(bal = "", "0.00", bal))
                i += 1
            Next
            Container(Containers(kind)(0), True).Add(ret)
            changed = True
            Return Ok(rsName, {New XElement(ret)})
        End Function

        ''' <summary>An employee's name is made from first, middle and last name when no Name is given.</summary>
        Private Shared Function EntryName(kind As String, body As XElement) As String
            If body.Element("Name") IsNot Nothing Then Return body.Element("Name").Value
            Return PersonName(body)
        End Function

        Private Shared Function PersonName(e As XElement) As String
            Return String.Join(" ", {"FirstName", "MiddleName", "LastName"}.Select(Function(n) Val(e, n).Trim()).Where(Function(s) s <> ""))
        End Function

        ''' <summary>Sets FullName and Sublevel (tree kinds) and checks the name is not in use.</summary>
        Private Sub SetName(ret As XElement, kind As String)
            Dim name = Val(ret, "Name")
            If name.Trim() = "" Then Throw New QBStatusException("3180", "There was an error when saving a " & kind & " list element: the name is empty.")
            Dim tree = TreeKinds.Contains(kind) OrElse (kind.StartsWith("Item") AndAlso Not kind.StartsWith("ItemSalesTax"))
            Dim parent = ret.Element("ParentRef")
            Dim full = If(parent IsNot Nothing AndAlso Val(parent, "FullName") <> "", Val(parent, "FullName") & ":" & name, name)
            Dim scope = If(EntityKinds.Contains(kind), "Entity", kind)
            Dim id = Val(ret, "ListID")
            If KindRecords(If(scope = "Entity", scope, Containers(kind)(0))).Any(Function(r) Val(r, "ListID") <> id AndAlso Same(FullNameOf(r), full)) Then
                Throw New QBStatusException("3100", "The name """ & full & """ of the list element is already in use.")
            End If
            If Not tree Then Return
            If ret.Element("FullName") Is Nothing Then ret.Element("Name").AddAfterSelf(New XElement("FullName", full)) Else ret.SetElementValue("FullName", full)
            Dim level = full.Count(Function(ch) ch = ":"c).ToString(Inv)
            If ret.Element("Sublevel") Is Nothing Then
                Dim after = If(ret.Element("ParentRef"), If(ret.Element("IsActive"), ret.Element("FullName")))
                after.AddAfterSelf(New XElement("Sublevel", level))
            Else
                ret.SetElementValue("Sublevel", level)
            End If
        End Sub

        Private Function MakeLine(src As XElement, retName As String) As XElement
            Dim line As New XElement(retName, New XElement("TxnLineID", NewTxnID()))
            line.Add(src.Elements().Where(Function(e) e.Name.LocalName <> "TxnLineID").Select(Function(e) New XElement(e)))
            FixLineAmount(line)
            Return line
        End Function

        ''' <summary>Amount = Quantity (default 1) x Rate or Cost, unless an Amount is given.</summary>
        Private Shared Sub FixLineAmount(line As XElement)
            If line.Element("Amount") IsNot Nothing Then Return
            Dim price = If(line.Element("Rate"), line.Element("Cost"))
            If price Is Nothing Then Return
            price.AddAfterSelf(New XElement("Amount", Money(Num(Val(line, "Quantity"), 1) * Num(price.Value))))
        End Sub

        ''' <summary>Every XRef naming a record (ListID or FullName) must name one that exists; it
        ''' then carries both its ListID and FullName. Empty refs are dropped.</summary>
        Private Sub ResolveRefs(ret As XElement, kind As String)
            For Each r In ret.Descendants().Where(Function(e) e.Name.LocalName.EndsWith("Ref") AndAlso (e.Element("ListID") IsNot Nothing OrElse e.Element("FullName") IsNot Nothing)).ToList()
                Dim id = Val(r, "ListID"), full = Val(r, "FullName")
                If id = "" AndAlso full = "" Then
                    r.Remove()
                    Continue For
                End If
                Dim target = RefKind(r.Name.LocalName, kind)
                Dim rec = Find(target, id, full)
                If rec Is Nothing Then
                    Throw New QBStatusException("3140", "There is an invalid reference to QuickBooks " & target & " """ & If(id <> "", id, full) &
                        """ in the " & kind & ".  QuickBooks error message: Invalid argument.  The specified record does not exist in the list.")
                End If
                r.RemoveNodes()
                r.Add(New XElement("ListID", IdOf(rec)), New XElement("FullName", FullNameOf(rec)))
            Next
        End Sub

        Private Shared Function RefKind(refName As String, ownKind As String) As String
            Dim k = refName.Substring(0, refName.Length - 3)
            If k.EndsWith("Account") Then Return "Account"
            If k.EndsWith("Entity") Then Return "Entity"
            If k.EndsWith("Vendor") Then Return "Vendor"
            If k.EndsWith("SalesTaxCode") Then Return "SalesTaxCode"
            If k = "Parent" Then Return Containers(ownKind)(0)
            If k.StartsWith("Item") Then Return "Item"
            If k.EndsWith("Terms") Then Return "Terms"
            Return k
        End Function

        ' ---------------------------------------------------------------- totals

        ''' <summary>Sets a computed field, adding it before the lines when the record lacks it.</summary>
        Private Shared Sub SetTotal(ret As XElement, name As String, value As String)
            Dim e = ret.Element(name)
            If e IsNot Nothing Then
                e.Value = value
                Return
            End If
            Dim anchor = ret.Elements().FirstOrDefault(Function(x) IsLineName(x.Name.LocalName) OrElse x.Name.LocalName = "DataExtRet")
            If anchor Is Nothing Then ret.Add(New XElement(name, value)) Else anchor.AddBeforeSelf(New XElement(name, value))
        End Sub

        Private Function Taxable(line As XElement) As Boolean
            Dim codeRef = line.Element("SalesTaxCodeRef")
            If codeRef Is Nothing Then
                Dim itemRef = line.Element("ItemRef")
                If itemRef Is Nothing Then Return False
                codeRef = Find("Item", Val(itemRef, "ListID"), Val(itemRef, "FullName"))?.Element("SalesTaxCodeRef")
                If codeRef Is Nothing Then Return False
            End If
            Return IsTrue(Val(Find("SalesTaxCode", Val(codeRef, "ListID"), Val(codeRef, "FullName")), "IsTaxable"))
        End Function

        Private Function TaxRate(ret As XElement) As Double
            Dim taxRef = ret.Element("ItemSalesTaxRef")
            If taxRef Is Nothing Then
                Dim cust = ret.Element("CustomerRef")
                If cust Is Nothing Then Return 0
                taxRef = Find("Customer", Val(cust, "ListID"), Val(cust, "FullName"))?.Element("ItemSalesTaxRef")
                If taxRef Is Nothing Then Return 0
            End If
            Return Num(Val(Find("Item", Val(taxRef, "ListID"), Val(taxRef, "FullName")), "TaxRate"))
        End Function

        Private Sub ComputeTotals(kind As String, ret As XElement)
            Dim lines = ret.Elements().Where(Function(e) e.Name.LocalName.EndsWith("LineRet")).ToList()
            Dim sum = lines.Sum(Function(l) Num(Val(l, "Amount")))
            Select Case kind
                Case "Invoice", "CreditMemo", "SalesReceipt", "Estimate", "SalesOrder"
                    Dim rate = TaxRate(ret)
                    Dim taxBase = Math.Round(CDec(lines.Where(Function(l) Taxable(l)).Sum(Function(l) Num(Val(l, "Amount")))), 2)
                    Dim tax = CDbl(Math.Round(taxBase * CDec(rate) / 100D, 2, MidpointRounding.AwayFromZero))
                    SetTotal(ret, "Subtotal", Money(sum))
                    SetTotal(ret, "SalesTaxPercentage", rate.ToString("0.00", Inv))
                    SetTotal(ret, "SalesTaxTotal", Money(tax))
                    Select Case kind
                        Case "Invoice"
                            Dim appliedAmount = Num(Val(ret, "AppliedAmount"))
                            SetTotal(ret, "AppliedAmount", Money(appliedAmount))
                            SetTotal(ret, "BalanceRemaining", Money(sum + tax + appliedAmount))
                            SetTotal(ret, "IsPaid", If(Math.Round(sum + tax + appliedAmount, 2) <= 0, "true", "false"))
                        Case "CreditMemo"
                            SetTotal(ret, "TotalAmount", Money(sum + tax))
                            SetTotal(ret, "CreditRemaining", Money(sum + tax))
                        Case Else
                            SetTotal(ret, "TotalAmount", Money(sum + tax))
                    End Select
                Case "Bill"
                    SetTotal(ret, "AmountDue", Money(sum))
                    SetTotal(ret, "OpenAmount", Money(sum))
                    SetTotal(ret, "IsPaid", If(Math.Round(sum, 2) <= 0, "true", "false"))
                Case "VendorCredit"
                    SetTotal(ret, "CreditAmount", Money(sum))
                Case "Check", "CreditCardCharge", "CreditCardCredit"
                    SetTotal(ret, "Amount", Money(sum))
                Case "ReceivePayment"
                    Dim total = Num(Val(ret, "TotalAmount"))
                    SetTotal(ret, "TotalAmount", Money(total))
                    SetTotal(ret, "UnusedPayment", Money(total - ret.Elements("AppliedToTxnRet").Sum(Function(a) Num(Val(a, "Amount")))))
                    SetTotal(ret, "UnusedCredits", "0.00")
            End Select
        End Sub

        ' ---------------------------------------------------------------- modify

        Private Function Modify(kind As String, body As XElement, rsName As String) As XElement
            If body Is Nothing Then Throw New QBStatusException("-1", "QuickBooks found an error when parsing the provided XML text stream: " & kind & "Mod is missing.")
            If kind = "DataExt" Then Return Ok(rsName, {SetDataExt(body)})
            Dim id = If(Val(body, "ListID") <> "", Val(body, "ListID"), Val(body, "TxnID"))
            Dim rec = KindRecords(kind).FirstOrDefault(Function(r) IdOf(r) = id)
            If rec Is Nothing Then Throw New QBStatusException("3120", "Object """ & id & """ specified in the request cannot be found.")
            Dim es = Val(body, "EditSequence")
            ' A Mod request without EditSequence is accepted here and applied to the current
            ' record, unlike QuickBooks, where a Mod request must carry EditSequence and is
            ' refused without it.
            If body.Element("EditSequence") IsNot Nothing AndAlso es <> Val(rec, "EditSequence") Then
                Throw New QBStatusException("3200", "The provided edit sequence """ & es & """ is out-of-date.")
            End If
            Dim work As New XElement(rec)
            Dim skip = {"ListID", "TxnID", "EditSequence"}
            Dim isLineMod = Function(n As String) n.EndsWith("LineMod") OrElse n.EndsWith("LineGroupMod")
            ' Plain fields: each named field replaces the record's field(s) of that name.
            For Each grp In body.Elements().Where(Function(e) Not skip.Contains(e.Name.LocalName) AndAlso Not isLineMod(e.Name.LocalName)).GroupBy(Function(e) e.Name.LocalName)
                Dim olds = work.Elements(grp.Key).ToList()
                Dim copies = grp.Select(Function(e) If(grp.Key = "IsActive", New XElement("IsActive", If(IsTrue(e.Value), "true", "false")), New XElement(e))).ToList()
                If olds.Count > 0 Then
                    olds(0).AddBeforeSelf(copies)
                    olds.ForEach(Sub(o) o.Remove())
                Else
                    Dim anchor = work.Elements().FirstOrDefault(Function(x) IsLineName(x.Name.LocalName) OrElse x.Name.LocalName = "DataExtRet")
                    If anchor Is Nothing Then work.Add(copies) Else anchor.AddBeforeSelf(copies)
                End If
            Next
            ' Lines: the lines listed replace the record's lines of that kind (TxnLineID -1 = new line).
            For Each grp In body.Elements().Where(Function(e) isLineMod(e.Name.LocalName)).GroupBy(Function(e) e.Name.LocalName)
                Dim retName = grp.Key.Substring(0, grp.Key.Length - 3) & "Ret"
                Dim olds = work.Elements(retName).ToList()
                Dim news As New List(Of XElement)
                For Each m In grp
                    Dim lineID = Val(m, "TxnLineID")
                    If lineID = "" OrElse lineID = "-1" Then
                        news.Add(MakeLine(m, retName))
                    Else
                        Dim old = olds.FirstOrDefault(Function(o) Val(o, "TxnLineID") = lineID)
                        If old Is Nothing Then Throw New QBStatusException("3120", "Object """ & lineID & """ specified in the request cannot be found.")
                        Dim upd As New XElement(old)
                        For Each f In m.Elements().Where(Function(e) e.Name.LocalName <> "TxnLineID").GroupBy(Function(e) e.Name.LocalName)
                            Dim was = upd.Elements(f.Key).ToList()
                            Dim fresh = f.Select(Function(e) New XElement(e)).ToList()
                            If was.Count > 0 Then was(0).AddBeforeSelf(fresh) Else upd.Add(fresh)
                            was.ForEach(Sub(o) o.Remove())
                        Next
                        If m.Element("Amount") Is Nothing AndAlso (m.Element("Rate") IsNot Nothing OrElse m.Element("Cost") IsNot Nothing OrElse m.Element("Quantity") IsNot Nothing) Then
                            upd.Elements("Amount").Remove()
                        End If
                        FixLineAmount(upd)
                        news.Add(upd)
                    End If
                Next
                Dim anchorLine = If(olds.FirstOrDefault(), work.Elements().FirstOrDefault(Function(x) x.Name.LocalName = "DataExtRet"))
                If anchorLine Is Nothing Then work.Add(news) Else anchorLine.AddBeforeSelf(news)
                olds.ForEach(Sub(o) o.Remove())
            Next
            ResolveRefs(work, kind)
            If Not IsTxnKind(kind) AndAlso kind <> "DataExtDef" Then
                If kind = "Employee" AndAlso body.Element("Name") Is Nothing AndAlso {"FirstName", "MiddleName", "LastName"}.Any(Function(n) body.Element(n) IsNot Nothing) Then
                    work.SetElementValue("Name", PersonName(work))
                End If
                SetName(work, kind)
            End If
            Touch(work)
            ComputeTotals(kind, work)
            rec.ReplaceWith(work)
            changed = True
            Dim answer As New XElement(work)
            answer.Descendants("DataExtRet").Remove()
            Return Ok(rsName, {answer})
        End Function

        ' ---------------------------------------------------------------- data extensions

        ''' <summary>DataExtAdd/DataExtMod: stores the value as a DataExtRet inside the record (or
        ''' its line) it belongs to, replacing an earlier value of the same owner and name.</summary>
        Private Function SetDataExt(body As XElement) As XElement
            Dim owner = Val(body, "OwnerID"), extName = Val(body, "DataExtName")
            Dim def = KindRecords("DataExtDef").FirstOrDefault(Function(d) Same(Val(d, "OwnerID"), owner) AndAlso Same(Val(d, "DataExtName"), extName))
            If def Is Nothing Then Throw New QBStatusException("3120", "Object """ & extName & """ specified in the request cannot be found.")
            Dim holder As XElement = Nothing
            Dim what As String
            If body.Element("TxnDataExtType") IsNot Nothing Then
                what = Val(body, "TxnID")
                holder = KindRecords(Val(body, "TxnDataExtType")).FirstOrDefault(Function(r) Val(r, "TxnID") = what)
            ElseIf body.Element("ListDataExtType") IsNot Nothing Then
                Dim objRef = body.Element("ListObjRef")
                what = If(Val(objRef, "ListID") <> "", Val(objRef, "ListID"), Val(objRef, "FullName"))
                holder = Find(Val(body, "ListDataExtType"), Val(objRef, "ListID"), Val(objRef, "FullName"))
            Else
                what = "Company"
                holder = doc.Root.Element("CompanyRet")
            End If
            If holder Is Nothing Then Throw New QBStatusException("3120", "Object """ & what & """ specified in the request cannot be found.")
            If body.Element("TxnLineID") IsNot Nothing Then
                Dim lineID = Val(body, "TxnLineID")
                holder = holder.Elements().FirstOrDefault(Function(l) Val(l, "TxnLineID") = lineID)
                If holder Is Nothing Then Throw New QBStatusException("3120", "Object """ & lineID & """ specified in the request cannot be found.")
            End If
            Dim dx As New XElement("DataExtRet", New XElement("OwnerID", Val(def, "OwnerID")), New XElement("DataExtName", Val(def, "DataExtName")),
                                   New XElement("DataExtType", Val(def, "DataExtType")), New XElement("DataExtValue", Val(body, "DataExtValue")))
            Dim old = holder.Elements("DataExtRet").FirstOrDefault(Function(d) Same(Val(d, "OwnerID"), owner) AndAlso Same(Val(d, "DataExtName"), extName))
            If old Is Nothing Then holder.Add(dx) Else old.ReplaceWith(dx)
            changed = True
            Return New XElement(dx)
        End Function

    End Class
End Namespace
