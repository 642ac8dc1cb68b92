' Builds qbXML request strings, sends them through AccountingLinkMain.getQBReply and reads the
' replies to look up or create QuickBooks payment terms, classes and customer types.
' get_all_QB_terms fills two shared arrays on AccountingLinkMain, QBTerms_standard and
' QBTerms_datedriven, with "name|days" entries through WalkOR. get_terms later searches those
' arrays by day count. When nothing matches, it creates a term with addtermtoQB and appends the
' same format, so later calls find it without another request. Both arrays must already exist (not
' Nothing), because WalkOR and get_terms read their Length before growing them.
' get_customerCategory queries a class by full name and falls back to addCategorytoQB when the
' reply lacks a zero status code.
Imports System.Xml
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports System.Collections.Generic
Imports Interop.QBXMLRP2
Imports QBenterprise.common
Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

#Region "Quickbooks functions"

    ''' <summary>
    ''' type must be "datedriven" or "standard". Date-driven uses days for both DayOfMonthDue and
    ''' DueNextMonthDays; days "15" gives "15 EOM" due on the 15th. Standard gives "Net " &amp;
    ''' days. Returns the new name on success and "" when QuickBooks reports an error for the add,
    ''' a negative statusCode, or the request or its reply fails.
    ''' </summary>
    Function addtermtoQB(ByVal type As String, ByVal days As String)
        ' When type matches neither "datedriven" nor "standard", this request and name both stay
        ' "", so every return path yields "".
        Dim QBTermsxmlRs As String = ""
        Dim strtoadd As String = ""
        Dim name As String = ""
        If type = "datedriven" Then
            name = days & " EOM"
            QBTermsxmlRs &= "<?xml version=""1.0"" ?>"
            QBTermsxmlRs &= "<?qbxml version=""" & AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?>"
            QBTermsxmlRs &= "<QBXML>"
            QBTermsxmlRs &= "<QBXMLMsgsRq onError=""stopOnError"">"
            QBTermsxmlRs &= "<DateDrivenTermsAddRq>"
            QBTermsxmlRs &= "<DateDrivenTermsAdd>"
            ' name and days are inserted without XML encoding, so days is expected to be plain
            ' digits such as "15".
            QBTermsxmlRs &= "<Name>" & name & "</Name>"
            QBTermsxmlRs &= "<DayOfMonthDue>" & days & "</DayOfMonthDue>"
            QBTermsxmlRs &= "<DueNextMonthDays>" & days & "</DueNextMonthDays>"
            QBTermsxmlRs &= "</DateDrivenTermsAdd>"
            QBTermsxmlRs &= "</DateDrivenTermsAddRq>"
            QBTermsxmlRs &= "</QBXMLMsgsRq>"
            QBTermsxmlRs &= "</QBXML>"

        ElseIf type = "standard" Then
            ' For days "30" the name is "Net 30". get_terms caches exactly this format after a
            ' successful add.
            name = "Net " & days
            QBTermsxmlRs &= "<?xml version=""1.0"" ?>"
            QBTermsxmlRs &= "<?qbxml version=""" & AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?>"
            QBTermsxmlRs &= "<QBXML>"
            QBTermsxmlRs &= "<QBXMLMsgsRq onError=""stopOnError"">"
            QBTermsxmlRs &= "<StandardTermsAddRq>"
            QBTermsxmlRs &= "<StandardTermsAdd>"
            QBTermsxmlRs &= "<Name>" & name & "</Name>"
            QBTermsxmlRs &= "<StdDueDays>" & days & "</StdDueDays>"
            QBTermsxmlRs &= "</StandardTermsAdd>"
            QBTermsxmlRs &= "</StandardTermsAddRq>"
            QBTermsxmlRs &= "</QBXMLMsgsRq>"
            QBTermsxmlRs &= "</QBXML>"
        End If

        Try


            Dim QBReply As String = AccountingLinkMain.getQBReply(QBTermsxmlRs, False)

            Dim QBErr As QBErrorInfo = New QBErrorInfo
            ' The reply tag must match the request type, because both getQBError and the parsing
            ' below locate the response by this name.
            Dim replyName As String = If(type = "datedriven", "DateDrivenTermsAddRs", "StandardTermsAddRs")
            QBErr = AccountingLinkMain.getQBError(replyName, QBReply)

            ' An error reported by getQBError is logged and ends the call before any XML parsing.
            If QBErr.isError Then
                common.writeLogToTalreVo("", "Error", QBErr.statusMessage, AppLogEnum.Error_Result, "")
                Return ""
            Else
                Dim txmlDoc As New XmlDocument
                txmlDoc.LoadXml(QBReply)
                Dim nlist As XmlNodeList
                nlist = txmlDoc.GetElementsByTagName(replyName)

                Dim node As XmlAttributeCollection
                Dim strStatusCode As String, strStatusSeverity As String, strStatusMessage As String
                For Each oNode As XmlNode In nlist

                    node = oNode.Attributes

                    ' A missing attribute makes GetNamedItem return Nothing, and reading Value
                    ' then throws. The Catch turns that into a message box and "". A zero or
                    ' positive statusCode, which covers warnings, counts as success.
                    strStatusCode = node.GetNamedItem("statusCode").Value
                    strStatusSeverity = node.GetNamedItem("statusSeverity").Value
                    strStatusMessage = node.GetNamedItem("statusMessage").Value
                    ' The first reply node decides the result. If there is none, execution
                    ' reaches the final Return name.
                    If Convert.ToInt32(strStatusCode) >= 0 Then
                        Return name
                    Else
                        Return ""

                    End If

                Next
            End If
        Catch ex As Exception
            ' Any failure, including a non-numeric statusCode or an unparsable reply, is shown to
            ' the user and reported as "".
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            Return ""
        End Try
        ' Reached only when the reply holds no element named replyName.
        Return name
    End Function

    ''' <summary>
    ''' Returns True when the class already exists, otherwise the result of adding it. The result is
    ''' a Boolean boxed as Object, or False after an exception.
    ''' </summary>
    Function get_customerCategory(ByVal CategoryName As String)
        Dim CategoryListQuery As String = ""
        CategoryListQuery &= "<?xml version=""1.0"" ?>"
        CategoryListQuery &= "<?qbxml version=""" & AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?>"
        CategoryListQuery &= "<QBXML>"
        CategoryListQuery &= "<QBXMLMsgsRq onError=""stopOnError"">"
        CategoryListQuery &= "<ClassQueryRq>"
        CategoryListQuery += "<FullName>" & common.encodeXML(common.decodeXML(CategoryName, False)) & "</FullName>"
        CategoryListQuery &= "</ClassQueryRq>"
        CategoryListQuery &= "</QBXMLMsgsRq>"
        CategoryListQuery &= "</QBXML>"

        Try


            Dim QBReply = AccountingLinkMain.getQBReply(CategoryListQuery, False)
            ' InStr gives the match position, 0 when absent, which converts to False. Any reply
            ' without a literal statusCode="0" anywhere, including a warning status, goes to the
            ' add path.
            If InStr(QBReply, "statusCode=""0""") Then
                Return True
            Else 'the category doesn't exist, so let's add it!
                ' The raw CategoryName is passed on, and addCategorytoQB applies its own decode
                ' and encode.
                Return addCategorytoQB(CategoryName)
            End If
        Catch ex As Exception
            ' The error text is kept on the shared txttoadd field as well as written to the log.
            AccountingLinkMain.txttoadd = "Error Getting Customer Category: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Adds a customer type named CompanyGroup. Returns True only when the reply has a zero status
    ''' code and the first CustomerTypeRet carries a non-empty ListID; every other outcome is False.
    ''' </summary>
    Function addCustomerTypetoQB(ByVal CompanyGroup As String)
        Dim requestXML As String = ""

        requestXML &= "<?xml version=""1.0"" ?>"
        requestXML &= "<?qbxml version=""" & AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?>"
        requestXML &= "<QBXML>"
        requestXML &= "<QBXMLMsgsRq onError=""stopOnError"">"
        requestXML &= "<CustomerTypeAddRq>"
        requestXML &= "<CustomerTypeAdd>"
        requestXML += "<Name>" & common.encodeXML(common.decodeXML(CompanyGroup, False)) & "</Name>"
        requestXML &= "</CustomerTypeAdd>"
        requestXML &= "</CustomerTypeAddRq>"
        requestXML &= "</QBXMLMsgsRq>"
        requestXML &= "</QBXML>"

        Try

            Dim QBReply = AccountingLinkMain.getQBReply(requestXML, False)
            If InStr(QBReply, "statusCode=""0""") Then

                Dim xmlDocument As New XmlDocument
                xmlDocument.LoadXml(QBReply)
                Dim responseNodes As XmlNodeList = xmlDocument.GetElementsByTagName("CustomerTypeAddRs")

                For Each responseNode As XmlNode In responseNodes
                    ' CustomerTypeRet is searched across the whole document, not under
                    ' responseNode. The first one found decides the result, so neither loop gets
                    ' past its first pass.
                    Dim returnNodes As XmlNodeList = xmlDocument.GetElementsByTagName("CustomerTypeRet")
                    For Each returnNode As XmlNode In returnNodes
                        ' A CustomerTypeRet without a ListID child makes SelectSingleNode return
                        ' Nothing, and InnerText then throws into the Catch, giving False.
                        If returnNode.SelectSingleNode("ListID").InnerText <> "" Then

                            Return True
                        Else
                            Return False
                        End If
                    Next
                Next
            Else
                Return False
            End If
        Catch ex As Exception

            Return False
        End Try
        ' Reached when the reply has no CustomerTypeAddRs or no CustomerTypeRet element.
        Return False
    End Function
    ''' <summary>
    ''' Adds a QuickBooks class named CategoryName, using the same success test as
    ''' addCustomerTypetoQB: a zero status code, then a non-empty ListID on the first ClassRet.
    ''' </summary>
    Function addCategorytoQB(ByVal CategoryName As String)
        Dim CategoryListQuery As String = ""
        CategoryListQuery &= "<?xml version=""1.0"" ?>"
        CategoryListQuery &= "<?qbxml version=""" & AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?>"
        CategoryListQuery &= "<QBXML>"
        CategoryListQuery &= "<QBXMLMsgsRq onError=""stopOnError"">"
        CategoryListQuery &= "<ClassAddRq>"
        CategoryListQuery &= "<ClassAdd>"
        CategoryListQuery += "<Name>" & common.encodeXML(common.decodeXML(CategoryName, False)) & "</Name>"
        CategoryListQuery &= "</ClassAdd>"
        CategoryListQuery &= "</ClassAddRq>"
        CategoryListQuery &= "</QBXMLMsgsRq>"
        CategoryListQuery &= "</QBXML>"
        Try


            Dim QBReply = AccountingLinkMain.getQBReply(CategoryListQuery, False)

            If InStr(QBReply, "statusCode=""0""") Then

                Dim xmlDocument As New XmlDocument
                xmlDocument.LoadXml(QBReply)
                Dim responseNodes As XmlNodeList = xmlDocument.GetElementsByTagName("ClassAddRs")

                For Each responseNode As XmlNode In responseNodes
                    Dim returnNodes As XmlNodeList = xmlDocument.GetElementsByTagName("ClassRet")
                    For Each returnNode As XmlNode In returnNodes
                        ' A ClassRet without ListID throws here and ends in the Catch, returning
                        ' False.
                        If returnNode.SelectSingleNode("ListID").InnerText <> "" Then
                            Return True
                        Else
                            Return False
                        End If
                    Next
                Next
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Loads active terms only. The shared arrays are never reset here, so each call appends
    ''' another copy of every term.
    ''' </summary>
    Function get_all_QB_terms()

        Dim QBTermsxmlRs As String = ""
        QBTermsxmlRs &= "<?xml version=""1.0"" ?>"
        QBTermsxmlRs &= "<?qbxml version=""" & AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?>"
        QBTermsxmlRs &= "<QBXML>"
        QBTermsxmlRs &= "<QBXMLMsgsRq onError=""stopOnError"">"
        QBTermsxmlRs &= "<TermsQueryRq>"
        QBTermsxmlRs &= "<ActiveStatus>ActiveOnly</ActiveStatus>"
        QBTermsxmlRs &= "</TermsQueryRq>"
        QBTermsxmlRs &= "</QBXMLMsgsRq>"
        QBTermsxmlRs &= "</QBXML>"
        Try
            Dim QBReply = AccountingLinkMain.getQBReply(QBTermsxmlRs, False)
            ' Parsing only starts when statusCode="0" appears somewhere in the reply; otherwise
            ' the function still returns True with nothing added.
            If InStr(QBReply, "statusCode=""0""") Then

                Dim xmlDocument As New XmlDocument
                xmlDocument.LoadXml(QBReply)
                Dim responseNodes As XmlNodeList = xmlDocument.GetElementsByTagName("TermsQueryRs")

                Dim node As XmlAttributeCollection
                Dim strStatusCode As String, strStatusSeverity As String, strStatusMessage As String
                For Each responseNode As XmlNode In responseNodes
                    node = responseNode.Attributes
                    strStatusCode = node.GetNamedItem("statusCode").Value
                    strStatusSeverity = node.GetNamedItem("statusSeverity").Value
                    strStatusMessage = node.GetNamedItem("statusMessage").Value
                    If Convert.ToInt32(strStatusCode) >= 0 Then

                        ' Both Ret lists are taken from the whole document, so a reply with
                        ' several TermsQueryRs elements would walk every term once per response.
                        Dim returnNodes As XmlNodeList = xmlDocument.GetElementsByTagName("StandardTermsRet")
                        For Each returnNode As XmlNode In returnNodes
                            ' "standard" and "date" are the type values WalkOR recognises; note
                            ' "date", not "datedriven" as in addtermtoQB.
                            WalkOR(returnNode, "standard")

                        Next
                        Dim returnNodes_datedriven As XmlNodeList = xmlDocument.GetElementsByTagName("DateDrivenTermsRet")
                        For Each returnNode As XmlNode In returnNodes_datedriven
                            WalkOR(returnNode, "date")

                        Next

                    End If
                Next
            End If
        Catch ex As Exception
            ' Errors go to the history text box and yield False. True means no exception occurred,
            ' not that any terms were found.
            AccountingLinkMain.txt_history.AppendText(ex.Message)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Appends one term to the matching shared array as "name|days". A type other than "standard"
    ''' or "date" does nothing.
    ''' </summary>
    Sub WalkOR(ByVal O_R As XmlNode, ByVal type As String)


        If O_R Is Nothing Then Exit Sub
        If type = "standard" Then

            ' ListID, TimeCreated, TimeModified, EditSequence and Name are read without a Nothing
            ' check. A term missing any of them throws out of this Sub into the Catch in
            ' get_all_QB_terms.
            Dim ListID As String = O_R.SelectSingleNode("./ListID").InnerText
            Dim TimeCreated As String = O_R.SelectSingleNode("./TimeCreated").InnerText
            Dim TimeModified As String = O_R.SelectSingleNode("./TimeModified").InnerText
            Dim EditSequence As String = O_R.SelectSingleNode("./EditSequence").InnerText
            Dim Name_R As String = ""
            Name_R = O_R.SelectSingleNode("./Name").InnerText

            If Not O_R.SelectSingleNode("./IsActive") Is Nothing Then
                Dim IsActive As String = O_R.SelectSingleNode("./IsActive").InnerText
            End If
            ' Stays "" when the term has no StdDueDays, giving an entry such as "Custom|".
            ' get_terms never matches that entry, because an empty days value is answered as due
            ' on receipt before any search.
            Dim StdDueDays As String = ""
            If Not O_R.SelectSingleNode("./StdDueDays") Is Nothing Then
                StdDueDays = O_R.SelectSingleNode("./StdDueDays").InnerText
            End If

            If Not O_R.SelectSingleNode("./StdDiscountDays") Is Nothing Then
                Dim StdDiscountDays As String = O_R.SelectSingleNode("./StdDiscountDays").InnerText
            End If
            If Not O_R.SelectSingleNode("./DiscountPct") Is Nothing Then
                Dim DiscountPct As String = O_R.SelectSingleNode("./DiscountPct").InnerText
            End If


            ' ReDim with the current Length as the new upper bound grows the array by one. For
            ' example, length 3 becomes 4, and index 3 receives the new entry.
            ReDim Preserve AccountingLinkMain.QBTerms_standard(AccountingLinkMain.QBTerms_standard.Length)
            ' get_terms splits this on "|" and compares index 1 with the requested days, e.g. "Net
            ' 30|30".
            AccountingLinkMain.QBTerms_standard(AccountingLinkMain.QBTerms_standard.Length - 1) = Name_R & "|" & StdDueDays

        End If
        If type = "date" Then
            Dim ListID As String = O_R.SelectSingleNode("./ListID").InnerText
            Dim TimeCreated As String = O_R.SelectSingleNode("./TimeCreated").InnerText
            Dim TimeModified As String = O_R.SelectSingleNode("./TimeModified").InnerText
            Dim EditSequence As String = O_R.SelectSingleNode("./EditSequence").InnerText
            Dim Name_R As String = ""
            Name_R = O_R.SelectSingleNode("./Name").InnerText

            If Not O_R.SelectSingleNode("./IsActive") Is Nothing Then
                Dim IsActive As String = O_R.SelectSingleNode("./IsActive").InnerText
            End If
            ' Only DayOfMonthDue is kept as the day count for date-driven terms. get_terms looks
            ' these up by that value.
            Dim DayOfMonthDue As String = ""
            If Not O_R.SelectSingleNode("./DayOfMonthDue") Is Nothing Then
                DayOfMonthDue = O_R.SelectSingleNode("./DayOfMonthDue").InnerText
            End If
            If Not O_R.SelectSingleNode("./DueNextMonthDays") Is Nothing Then
                Dim DueNextMonthDays As String = O_R.SelectSingleNode("./DueNextMonthDays").InnerText
            End If
            If Not O_R.SelectSingleNode("./DiscountDayOfMonth") Is Nothing Then
                Dim DiscountDayOfMonth As String = O_R.SelectSingleNode("./DiscountDayOfMonth").InnerText
            End If
            If Not O_R.SelectSingleNode("./DiscountPct") Is Nothing Then
                Dim DiscountPct As String = O_R.SelectSingleNode("./DiscountPct").InnerText
            End If

            ' Same grow-by-one append as the standard branch.
            ReDim Preserve AccountingLinkMain.QBTerms_datedriven(AccountingLinkMain.QBTerms_datedriven.Length)
            AccountingLinkMain.QBTerms_datedriven(AccountingLinkMain.QBTerms_datedriven.Length - 1) = Name_R & "|" & DayOfMonthDue

        End If


    End Sub

    ''' <summary>
    ''' Returns the name of a term for a day count. MorI "2" means a standard term (days after
    ''' invoice) and "4" a date-driven one. Any other code except the literal words skips both
    ''' search and add and falls back to the due-on-receipt name.
    ''' </summary>
    Private Function get_terms(ByVal days As String, ByVal MorI As String)
        Select Case MorI
            Case "2"
                MorI = "invoice"

            Case "4"
                MorI = "month"
        End Select
        ' This default is returned for zero days, unknown MorI or a failed add. US mode spells it
        ' with a lower-case "receipt".
        Dim QBterm As Object = "Due on Receipt"
        If AccountingLinkMain.QBHostInfo.CountryMode = "US" Then
            QBterm = "Due on receipt"
        End If
        Dim returnstring As String = ""

        If days = "" Then

            ' An empty days value becomes "0" through implicit conversion, so the check below
            ' treats it as due on receipt.
            days = 0
        End If
        Try


            ' CDbl throws on non-numeric days such as "abc", and the Catch then returns False
            ' instead of a name. "0.0" also counts as zero.
            If CDbl(days) = 0 Then  'due on receipt
                returnstring = QBterm
            Else
                If MorI = "month" Then 'date driven

                    For Each i As String In AccountingLinkMain.QBTerms_datedriven

                        If i Is Nothing Then Continue For
                        Dim splitvals As String() = i.Split("|")
                        ' The match is a plain string comparison against the raw days, so "30"
                        ' matches a "…|30" entry but "30.0" or " 30" does not, and leads to adding
                        ' a new term. The loop does not exit on a match, so the last matching
                        ' entry wins.
                        If (splitvals(1) = days) Then returnstring = splitvals(0)

                    Next
                ElseIf MorI = "invoice" Then
                    For Each i As String In AccountingLinkMain.QBTerms_standard

                        If i Is Nothing Then Continue For
                        Dim splitvals As String() = i.Split("|")
                        If (splitvals(1) = days) Then returnstring = splitvals(0)

                    Next
                End If
                If returnstring = "" Then
                    If MorI = "month" Then

                        ' For days "15" this creates "15 EOM". The cached entry "15 EOM|15" lets
                        ' the next request for 15 days find it locally.
                        returnstring = addtermtoQB("datedriven", days)

                        If returnstring <> "" Then
                            ' Appended only when QuickBooks accepted the add, which keeps the
                            ' cache in step with the company file.
                            ReDim Preserve AccountingLinkMain.QBTerms_datedriven(AccountingLinkMain.QBTerms_datedriven.Length)
                            AccountingLinkMain.QBTerms_datedriven(AccountingLinkMain.QBTerms_datedriven.Length - 1) = days & " EOM" & "|" & days
                        End If
                    ElseIf MorI = "invoice" Then

                        ' For days "30" this creates "Net 30", cached as "Net 30|30".
                        returnstring = addtermtoQB("standard", days)

                        If returnstring <> "" Then
                            ReDim Preserve AccountingLinkMain.QBTerms_standard(AccountingLinkMain.QBTerms_standard.Length)
                            AccountingLinkMain.QBTerms_standard(AccountingLinkMain.QBTerms_standard.Length - 1) = "Net " & days & "|" & days
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Gettings Terms List from QuickBooks " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
            ' The caller receives False here rather than a term name.
            Return False
        End Try
        ' An empty result after a failed add, or after an unrecognised MorI, falls back to the
        ' due-on-receipt name.
        If returnstring = "" Then returnstring = QBterm
        Return returnstring

    End Function

#End Region


End Class
