Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Partial Public Class AccountingLinkMain
	Inherits System.Windows.Forms.Form


	''' <summary>
	''' Looks up a vendor credit by building a VendorCreditQueryRq for the vendor named in card,
	''' sending it through getQBReply and reading the reply into a QBRecordInfo. On an exact
	''' reference match, ListID holds the credit's TxnID and EditSequence its edit sequence. With
	''' isDupCheck True, an error reply is returned without being logged.
	''' </summary>
	Public Function getQBVendorCredit(thisVendorCredit As String, card As String, Optional isDupCheck As Boolean = False)
		Dim QBvendorcreditinfo As New QBRecordInfo

		Dim GetVendorCredit As String = ""
		GetVendorCredit &= "<?xml version=""1.0"" ?>"
		GetVendorCredit &= "<?qbxml version=""" & QBHostInfo.SupportedQBXMLVersion & """?>"
		GetVendorCredit &= "<QBXML>"
		GetVendorCredit &= "<QBXMLMsgsRq onError=""stopOnError"">"
		GetVendorCredit &= "<VendorCreditQueryRq>"
		GetVendorCredit &= "<EntityFilter>"
		' Both caller values pass through common.correctXML before being concatenated into element
		' text, because the request is built as a raw string rather than with an XML writer.
		GetVendorCredit &= "<FullName>" & common.correctXML(card) & "</FullName>"
		GetVendorCredit &= "</EntityFilter>"
		GetVendorCredit &= "<RefNumberFilter>"
		' Contains makes QuickBooks return partial matches as well, so searching "12" can bring
		' back refs "12", "112" and "1200". The loop further down keeps only the exact one.
		GetVendorCredit &= "<MatchCriterion>Contains</MatchCriterion>"
		GetVendorCredit &= "<RefNumber>" & common.correctXML(thisVendorCredit) & "</RefNumber>"
		GetVendorCredit &= "</RefNumberFilter>"
		GetVendorCredit &= "</VendorCreditQueryRq>"
		GetVendorCredit &= "</QBXMLMsgsRq>"
		GetVendorCredit &= "</QBXML>"
		Try
			Dim strResponse As String
			strResponse = getQBReply(GetVendorCredit, False)
			Dim errInfo As QBErrorInfo
			' When getQBError flags the reply, the status details are only logged, not copied into
			' errorMessage. The caller sees isError True and Exists False.
			errInfo = getQBError("VendorCreditQueryRs", strResponse)
			If errInfo.isError = True Then
				QBVendorCreditinfo.isError = True
				QBVendorCreditinfo.Exists = False

				If isDupCheck = False Then
					common.writeLogToTalreVo("", "", errInfo.statusMessage & " [" & errInfo.statusSeverity & " (" & errInfo.statusCode & ")]", AppLogEnum.Error_Result, "")
				End If


				Return QBVendorCreditinfo

			End If
			' * Convert to XML and parse statusCode, statusSeverity and statusMessage
			Dim qbvendorcreditDoc As New XmlDocument
			qbvendorcreditDoc.LoadXml(strResponse)
			' Item(0) is Nothing if the reply lacks this element, and the Attributes access then
			' throws into the Catch below.
			Dim qbVendorCreditsRs As XmlNode = qbvendorcreditDoc.GetElementsByTagName("VendorCreditQueryRs").Item(0)
			Dim qbVendorCreditAttributes As XmlAttributeCollection = qbVendorCreditsRs.Attributes
			' The leading "//" makes this XPath search the whole document, not just the children
			' of qbVendorCreditsRs.
			Dim qbVendorCredits As XmlNodeList = qbVendorCreditsRs.SelectNodes("//VendorCreditRet")
			Dim statusCode As String = qbVendorCreditAttributes.GetNamedItem("statusCode").Value
			Dim statusSeverity As String = qbVendorCreditAttributes.GetNamedItem("statusSeverity").Value
			Dim statusMessage As String = qbVendorCreditAttributes.GetNamedItem("statusMessage").Value
			' A non-zero status that getQBError did not flag is stored in errorMessage, but
			' isError stays False. Callers must check errorMessage to see it.
			If statusCode <> "0" Then
				QBVendorCreditinfo.errorMessage = New QBErrorInfo
				QBVendorCreditinfo.errorMessage.statusCode = statusCode
				QBVendorCreditinfo.errorMessage.statusMessage = statusMessage
				QBVendorCreditinfo.errorMessage.statusSeverity = statusSeverity
				QBVendorCreditinfo.Exists = False
				Return QBVendorCreditinfo
			End If
			Dim i As Integer
			' The loop never exits early, so if several credits share the exact reference, the
			' last one's TxnID and EditSequence win. With no exact match, Exists is left as this
			' method found it.
			For i = 0 To qbVendorCredits.Count - 1
				Dim qbVendorCredit As XmlNode = qbVendorCredits.Item(i)
				If qbVendorCredit.SelectSingleNode("./RefNumber").InnerText = thisVendorCredit Then
					QBVendorCreditinfo.ListID = qbVendorCredit.SelectSingleNode("./TxnID").InnerText
					QBVendorCreditinfo.EditSequence = qbVendorCredit.SelectSingleNode("./EditSequence").InnerText
					QBVendorCreditinfo.Exists = True
				End If
			Next
		Catch ex As Exception
			' Any exception lands here, including one from getQBReply, a parse failure or a
			' missing child node. It is logged whatever isDupCheck says.
			common.writeLogToTalreVo("", "Error", ex.Message, AppLogEnum.Error_Result, "")
			QBVendorCreditinfo.isError = True
			Return QBVendorCreditinfo
		End Try

		Return QBVendorCreditinfo

	End Function


	''' <summary>
	''' Has the same shape as getQBVendorCredit but sends a BillQueryRq, so a receipt is matched
	''' against bills of the vendor in card. The bill's TxnID is returned in ListID.
	''' </summary>
	Public Function getQBReceipt(thisReceipt As String, card As String, Optional isDupCheck As Boolean = False)
		Dim QBreceiptinfo As New QBRecordInfo

		Dim GetReceipt As String = ""
		GetReceipt &= "<?xml version=""1.0"" ?>"
		GetReceipt &= "<?qbxml version=""" & QBHostInfo.SupportedQBXMLVersion & """?>"
		GetReceipt &= "<QBXML>"
		GetReceipt &= "<QBXMLMsgsRq onError=""stopOnError"">"
		GetReceipt &= "<BillQueryRq>"
		GetReceipt &= "<EntityFilter>"
		GetReceipt &= "<FullName>" & common.correctXML(card) & "</FullName>"
		GetReceipt &= "</EntityFilter>"
		GetReceipt &= "<RefNumberFilter>"
		GetReceipt &= "<MatchCriterion>Contains</MatchCriterion>"
		GetReceipt &= "<RefNumber>" & common.correctXML(thisReceipt) & "</RefNumber>"
		GetReceipt &= "</RefNumberFilter>"
		GetReceipt &= "</BillQueryRq>"
		GetReceipt &= "</QBXMLMsgsRq>"
		GetReceipt &= "</QBXML>"
		Try
			Dim strResponse As String
			strResponse = getQBReply(GetReceipt, False)
			Dim errInfo As QBErrorInfo
			errInfo = getQBError("BillQueryRs", strResponse)
			If errInfo.isError = True Then
				QBreceiptinfo.isError = True
				QBreceiptinfo.Exists = False

				If isDupCheck = False Then
					common.writeLogToTalreVo("", "", errInfo.statusMessage & " [" & errInfo.statusSeverity & " (" & errInfo.statusCode & ")]", AppLogEnum.Error_Result, "")
				End If


				Return QBreceiptinfo

			End If
			' * Convert to XML and parse statusCode, statusSeverity and statusMessage
			Dim qbreceiptDoc As New XmlDocument
			qbreceiptDoc.LoadXml(strResponse)
			Dim QBReceiptsRs As XmlNode = qbreceiptDoc.GetElementsByTagName("BillQueryRs").Item(0)
			Dim QBReceiptAttributes As XmlAttributeCollection = QBReceiptsRs.Attributes
			Dim QBReceipts As XmlNodeList = QBReceiptsRs.SelectNodes("//BillRet")
			Dim statusCode As String = QBReceiptAttributes.GetNamedItem("statusCode").Value
			Dim statusSeverity As String = QBReceiptAttributes.GetNamedItem("statusSeverity").Value
			Dim statusMessage As String = QBReceiptAttributes.GetNamedItem("statusMessage").Value
			If statusCode <> "0" Then
				QBreceiptinfo.errorMessage = New QBErrorInfo
				QBreceiptinfo.errorMessage.statusCode = statusCode
				QBreceiptinfo.errorMessage.statusMessage = statusMessage
				QBreceiptinfo.errorMessage.statusSeverity = statusSeverity
				QBreceiptinfo.Exists = False
				Return QBreceiptinfo
			End If


			Dim i As Integer
			For i = 0 To QBReceipts.Count - 1
				Dim QBReceipt As XmlNode = QBReceipts.Item(i)
				' Exact comparison after the Contains filter: "12" matches a bill whose RefNumber
				' is "12" but not one with "112".
				If QBReceipt.SelectSingleNode("./RefNumber").InnerText = thisReceipt Then
					QBreceiptinfo.ListID = QBReceipt.SelectSingleNode("./TxnID").InnerText
					QBreceiptinfo.EditSequence = QBReceipt.SelectSingleNode("./EditSequence").InnerText
					QBreceiptinfo.Exists = True
				End If
			Next
		Catch ex As Exception
			common.writeLogToTalreVo("", "Error", ex.Message, AppLogEnum.Error_Result, "")
			QBreceiptinfo.isError = True
			Return QBreceiptinfo
		End Try

		Return QBreceiptinfo

	End Function

	''' <summary>
	''' Chooses between two lookups using the PAYMENT_FIX ini value, compared case-sensitively, so
	''' only the exact string "true" selects the data-extension path. No Try wraps this method, so
	''' failures in getQBReply or XML parsing reach the caller.
	''' </summary>
	Public Function getQBPayment(thisPayment As String, customerName As String, txnDate As String)
		Dim QBpaymentinfo As New QBRecordInfo

		Dim GetPayment As String = ""
		GetPayment &= "<?xml version=""1.0""?><?qbxml version=""" & QBHostInfo.SupportedQBXMLVersion
		Dim isUsingPaymentFix = CStr(common.iniLoad("VERSION", "PAYMENT_FIX"))
		If isUsingPaymentFix = "true" Then
			' Queries the customer's payments dated up to txnDate, with an empty FromTxnDate.
			' Asking for OwnerID makes each payment carry its data extensions so thisPayment can
			' be matched against them. txnDate is inserted without correctXML.
			GetPayment += """?><QBXML><QBXMLMsgsRq onError=""stopOnError""><ReceivePaymentQueryRq><TxnDateRangeFilter><FromTxnDate></FromTxnDate><ToTxnDate>" & txnDate & "</ToTxnDate></TxnDateRangeFilter><EntityFilter><FullName>" & common.correctXML(customerName) & "</FullName></EntityFilter><OwnerID>" & QBPaymentDataExtensionGUID & "</OwnerID></ReceivePaymentQueryRq></QBXMLMsgsRq></QBXML>"

		Else
			' The other path relies on QuickBooks matching the payment's own RefNumber.
			GetPayment += """?><QBXML><QBXMLMsgsRq onError=""stopOnError""><ReceivePaymentQueryRq><RefNumber>" & common.correctXML(thisPayment) & "</RefNumber></ReceivePaymentQueryRq></QBXMLMsgsRq></QBXML>"

		End If
		Dim strPaymentResponse As String = ""
		strPaymentResponse = getQBReply(GetPayment, False)
		' * Convert to XML and parse statusCode, statusSeverity and statusMessage
		Dim errInfo As QBErrorInfo
		' errInfo is not used to decide the outcome; the InStr test below does that.
		errInfo = getQBError("ReceivePaymentQueryRs", strPaymentResponse)

		' InStr returns the 1-based position, or 0 if absent, and VB treats non-zero as True. Any
		' statusCode="0" text anywhere in the reply therefore counts as success.
		If InStr(strPaymentResponse, "statusCode=" & Chr(34) & "0" & Chr(34) & "") Then

			If isUsingPaymentFix = "true" Then
				Dim qbResponse As New XmlDocument
				qbResponse.LoadXml(strPaymentResponse)
				Dim QBPaymentsRs As XmlNodeList = qbResponse.GetElementsByTagName("ReceivePaymentQueryRs").Item(0).SelectNodes("//ReceivePaymentRet")

				For Each qbPaymentRs As XmlNode In QBPaymentsRs
					' An exception while reading one payment is swallowed, and the scan moves on
					' to the next payment.
					Try
						Dim QBDataExtensions As XmlNodeList = qbPaymentRs.SelectNodes("./DataExtRet")
						For Each dataExtRefRs As XmlNode In QBDataExtensions
							Dim dataExtRef As String = dataExtRefRs.SelectSingleNode("./OwnerID").InnerText
							' A payment matches only when a data extension both holds thisPayment
							' as its value and belongs to QBPaymentDataExtensionGUID. Later
							' matching payments overwrite earlier ones.
							If dataExtRefRs.SelectSingleNode("./DataExtValue").InnerText = thisPayment And dataExtRef = QBPaymentDataExtensionGUID Then
								QBpaymentinfo.ListID = qbPaymentRs.SelectSingleNode("./TxnID").InnerText
								QBpaymentinfo.EditSequence = qbPaymentRs.SelectSingleNode("./EditSequence").InnerText
								' In test mode the found IDs are echoed to the history box for
								' inspection.
								If cb_testmode.Checked Then
									txt_history.AppendText(vbNewLine & thisPayment & " : Payment TxnID " & QBpaymentinfo.ListID & vbNewLine)
									txt_history.AppendText(thisPayment & " : Payment EditSequence " & QBpaymentinfo.EditSequence & vbNewLine)
								End If
								QBpaymentinfo.Exists = True
							End If
						Next
					Catch ex As Exception

					End Try
				Next
			Else
				Dim qbresponseDoc As New XmlDocument
				qbresponseDoc.LoadXml(strPaymentResponse)
				' Only the first ReceivePaymentRet is used. If there is none, Item(0) is Nothing
				' and the next line throws to the caller.
				Dim QBPaymentsRs As XmlNode = qbresponseDoc.GetElementsByTagName("ReceivePaymentQueryRs").Item(0).SelectNodes("//ReceivePaymentRet").Item(0)
				QBpaymentinfo.ListID = QBPaymentsRs.SelectSingleNode("./TxnID").InnerText
				QBpaymentinfo.EditSequence = QBPaymentsRs.SelectSingleNode("./EditSequence").InnerText
				If cb_testmode.Checked Then
					txt_history.AppendText(vbNewLine & thisPayment & " : Payment TxnID " & QBpaymentinfo.ListID & vbNewLine)
					txt_history.AppendText(thisPayment & " : Payment EditSequence " & QBpaymentinfo.EditSequence & vbNewLine)
				End If
				QBpaymentinfo.Exists = True
			End If
		Else
			QBpaymentinfo.Exists = False
		End If

		Return QBpaymentinfo

	End Function

	''' <summary>
	''' Returns a list of TaxCodes fetched through common.getsimPROResponse, using either a
	''' named-API call or an XML request depending on V11. searcher is only sent on the V11 path;
	''' the other path always sends an empty Search.
	''' </summary>
	Public Function getTALREVOTaxCodes(Optional searcher As String = "%")

		Dim taxCodeList As IList(Of TaxCodes) = New List(Of TaxCodes)
		Dim taxRes As String = ""

		If V11 Then

			Dim lstX As IList(Of ExtraList) = New List(Of ExtraList)
			Dim apiP As String = "TaxCodeSearch"
			Dim tmpX As ExtraList
			tmpX = New ExtraList
			tmpX.key = "CompanyID"
			' CompanyID is sent as an empty value typed Integer; Search defaults to "%".
			tmpX.value = ""
			tmpX.type = "Integer"
			lstX.Add(tmpX)
			tmpX = New ExtraList
			tmpX.key = "Search"
			tmpX.value = searcher
			tmpX.type = "String"
			lstX.Add(tmpX)

			taxRes = common.getsimPROResponse(Nothing, False, "", apiP, lstX, False, False, False)
			' An empty response skips parsing, and the method returns an empty list.
			If taxRes <> "" Then
				Dim jsondata1 As Linq.JObject = Linq.JObject.Parse(taxRes)
				Dim taxValue As Linq.JToken
				Dim taxielems As Linq.JEnumerable(Of JToken) = jsondata1("result").Children()
				Dim settings As JsonSerializerSettings = New JsonSerializerSettings()
				Try


					' Guesses the shape of result. For an array of objects, First is the first
					' object and First.First a property, whose HasValues is True, so each element
					' is deserialized. For a single object with a plain first value, First.First
					' is a JValue, whose HasValues is False, so result is read as one record.
					If jsondata1("result").First.First.HasValues = True Then
						'multirecords
						For Each taxValue In taxielems
							settings = New JsonSerializerSettings
							settings.NullValueHandling = NullValueHandling.[Ignore]
							Dim taxCode As TaxCodes = JsonConvert.DeserializeObject(Of TaxCodes)(taxValue.ToString(), settings)
							taxCodeList.Add(taxCode)
						Next
					Else
						'single record
						settings.NullValueHandling = NullValueHandling.[Ignore]
						Dim taxCode As TaxCodes = JsonConvert.DeserializeObject(Of TaxCodes)(jsondata1("result").ToString(), settings)
						taxCodeList.Add(taxCode)

					End If

				Catch ex As Exception

					' Reached when the shape guess fails, for example a single object whose first
					' property is itself an object. The loop then deserializes "name": {...} text
					' and throws, so result is retried as one record. If that also fails, the list
					' keeps whatever was already added.
					Try
						settings.NullValueHandling = NullValueHandling.[Ignore]
						Dim taxCode As TaxCodes = JsonConvert.DeserializeObject(Of TaxCodes)(jsondata1("result").ToString(), settings)
						taxCodeList.Add(taxCode)

					Catch ex2 As Exception

					End Try

				End Try

				' parseError sees the raw response after parsing, whether or not any record was
				' read.
				common.parseError(taxRes, False)
			End If

		Else
			System.Net.ServicePointManager.ServerCertificateValidationCallback = New Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateCertificate)

			Dim tRequest As MemoryStream = New MemoryStream()

			Dim tXWrt As XmlWriter = XmlWriter.Create(tRequest)
			tXWrt.WriteStartElement("Details")

			tXWrt.WriteStartElement("Login")
			tXWrt.WriteElementString("User", talreVoConnectionInfo.username)
			tXWrt.WriteElementString("Pass", talreVoConnectionInfo.password)
			' CompanyID goes in Login for types "L" and "S" but in RequestTaxCodes for "E". Other
			' type values send none.
			If talreVoConnectionInfo.talreVoType = "L" Or talreVoConnectionInfo.talreVoType = "S" Then
				tXWrt.WriteElementString("CompanyID", simprolite_ID)
			End If
			tXWrt.WriteEndElement()

			tXWrt.WriteStartElement("RequestTaxCodes")


			If talreVoConnectionInfo.talreVoType = "E" Then
				tXWrt.WriteElementString("CompanyID", company_ID)
			End If
			tXWrt.WriteElementString("Search", "")
			tXWrt.WriteEndElement()


			tXWrt.WriteEndElement()
			' Close flushes the writer's buffered output into tRequest before the stream is handed
			' on.
			tXWrt.Close()

			taxRes = common.getsimPROResponse(tRequest, False, "", "", Nothing, True, False, False)


			taxRes = common.decodeXML(taxRes, True)
			' Escapes only ampersands with a space on each side, so "Parts & Labour" loads but
			' "A&B" still makes LoadXml throw into the Catch.
			taxRes = Replace(taxRes, " & ", " &amp; ")

			Try
				Dim responseX As TaxCodes = New TaxCodes
				Dim TaxcoderesultsDoc As New XmlDocument
				TaxcoderesultsDoc.LoadXml((taxRes))
				Dim customerNodes As XmlNodeList = TaxcoderesultsDoc.GetElementsByTagName("TaxCodes").Item(0).SelectNodes("//TaxCode")
				For Each customerNode As XmlNode In customerNodes
					Dim serializer As XmlSerializer = New XmlSerializer(responseX.[GetType]())
					Dim modifiedXML As String = customerNode.OuterXml.ToString()
					' XmlSerializer for TaxCodes expects a TaxCodes root, so each TaxCode element
					' is renamed by plain string replacement. The replacement only catches tags
					' written exactly as <TaxCode> and </TaxCode>.
					modifiedXML = modifiedXML.Replace("<TaxCode>", "<TaxCodes>").Replace("</TaxCode>", "</TaxCodes>")
					responseX = serializer.Deserialize(New StringReader(modifiedXML))
					taxCodeList.Add(responseX)
				Next
			Catch ex As Exception
				' The message goes through the form-level txttoadd before logging, and the list
				' keeps the codes added before the failure.
				txttoadd = "Error Retrieving Tax Codes: " & ex.Message
				common.writeLogToTalreVo("", "Error", txttoadd, AppLogEnum.Error_Result, "")
			End Try

		End If
		Return taxCodeList
	End Function

	''' <summary>
	''' Looks up a customer by exact FullName and returns the first CustomerRet's ListID and
	''' EditSequence, since customers are list objects with a ListID rather than a TxnID. The InStr
	''' test means Exists is False unless a statusCode="0" appears. There is no Try, so exceptions
	''' from getQBReply or LoadXml reach the caller.
	''' </summary>
	Public Function getQBClient(thisClient As String)
		Dim QBclientinfo As New QBRecordInfo

		Dim GetClient As String = ""
		GetClient &= "<?xml version=""1.0""?><?qbxml version=""" & QBHostInfo.SupportedQBXMLVersion
		GetClient += """?><QBXML><QBXMLMsgsRq onError=""stopOnError""><CustomerQueryRq><FullName>" & common.correctXML(thisClient) & "</FullName></CustomerQueryRq></QBXMLMsgsRq></QBXML>"
		Dim strclientResponse As String = ""
		strclientResponse = getQBReply(GetClient, False)
		' * Convert to XML and parse statusCode, statusSeverity and statusMessage
		Dim errInfo As QBErrorInfo
		errInfo = getQBError("CustomerQueryRs", strclientResponse)

		If InStr(strclientResponse, "statusCode=" & Chr(34) & "0" & Chr(34) & "") Then
			Dim qbresponseDoc As New XmlDocument
			qbresponseDoc.LoadXml(strclientResponse)
			Dim QBClientsRs As XmlNode = qbresponseDoc.GetElementsByTagName("CustomerQueryRs").Item(0).SelectNodes("//CustomerRet").Item(0)
			QBclientinfo.ListID = QBClientsRs.SelectSingleNode("./ListID").InnerText
			QBclientinfo.EditSequence = QBClientsRs.SelectSingleNode("./EditSequence").InnerText
			If cb_testmode.Checked Then
				txt_history.AppendText(vbNewLine & thisClient & " : Client LISTID " & QBclientinfo.ListID & vbNewLine)
				txt_history.AppendText(thisClient & " : Client EditSequence " & QBclientinfo.EditSequence & vbNewLine)
			End If
			QBclientinfo.Exists = True
		Else
			QBclientinfo.Exists = False
		End If

		Return QBclientinfo

	End Function

End Class
