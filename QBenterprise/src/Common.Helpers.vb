' Shared helpers for the main form: they build and send an XML search request, escape and unescape
' text for XML, read and write INI settings, filter and print the log shown in the history box,
' and pick item IDs for tax codes. Nearly all of them read or change controls and fields on
' My.Forms.AccountingLinkMain directly, so they need that form loaded and must run on the UI
' thread. Settings go through iniLoad, which reloads parsedData from disk on each call, and
' iniSave, which writes the whole file after each key. Printing is split in two: doPrint or
' doPrintPreview fill StringToPrint, and doPrintLog then consumes it one page at a time.
Imports System
Imports System.Net
Imports System.IO
Imports Newtonsoft
Imports Newtonsoft.Json
Imports INIFileParser
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Management
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates

Partial Public Class Common
    ''' <summary>
    ''' Builds a Details document with a Login block (user, password, and CompanyID only for
    ''' connection types L and S) and a block named after type holding the quoted search text, plus
    ''' CompanyID for type E. It sends the document and returns the response from its first "&lt;"
    ''' onward. No return type is declared, so the result is an Object holding a String.
    ''' </summary>
    Public Function getXMLOnly(ByVal type As String, ByVal thisName As String)
		Dim thisData As String = ""
		Try
			' This sets the callback for the whole process, so every later HTTPS call made through
			' ServicePointManager is checked by ValidateCertificate, not just this one.
			ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateCertificate
			My.Forms.AccountingLinkMain.lbl_action.Text = "Loading " + type + " from talreVo"
			' Lets the label repaint before the blocking request starts.
			System.Windows.Forms.Application.DoEvents()
			Dim xmlStream As New MemoryStream()
			Dim xml As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(xmlStream)
			xml.WriteStartElement("Details")
			xml.WriteStartElement("Login")
			xml.WriteElementString("User", My.Forms.AccountingLinkMain.txt_talrevo_username.Text)
			xml.WriteElementString("Pass", My.Forms.AccountingLinkMain.txt_talrevo_password.Text)
			If My.Forms.AccountingLinkMain.talreVoConnectionInfo.talreVoType = "L" _
			Or My.Forms.AccountingLinkMain.talreVoConnectionInfo.talreVoType = "S" Then
				xml.WriteElementString("CompanyID", My.Forms.AccountingLinkMain.txt_talrevo_server.Text)
			End If
			xml.WriteEndElement()
			xml.WriteStartElement(type)
			xml.WriteElementString("Search", fix_sql(thisName))
			If My.Forms.AccountingLinkMain.talreVoConnectionInfo.talreVoType = "E" Then xml.WriteElementString("CompanyID", My.Forms.AccountingLinkMain.company_ID)
			xml.WriteEndElement()

			xml.WriteEndElement()

			' Close flushes the writer, so the stream holds the complete document only after this
			' line.
			xml.Close()
			Dim thisString As String = getsimPROResponse(xmlStream, False, "", "", Nothing, True, False, False)
			' If the response has no "<", IndexOf gives -1 and Substring throws, which the Catch
			' turns into "".
			thisString = thisString.Substring(thisString.IndexOf("<"))
			Dim xmlLines() As String = Split(thisString, Chr(13) + Chr(10))
			' The response is split on CRLF. When its third line already holds the closing tag for
			' type, the reply counts as empty and "" is returned. A reply with fewer than three
			' lines throws here and also returns "".
			If InStr(xmlLines(2), "</" + type + ">") <> 0 Then
				Return ""
			End If

			thisData = thisString

		Catch ex As Exception
			Return ""
		End Try
		Return thisData
	End Function
	Public Function encodeXML(ByVal thisXML As String)
		' The "&" is replaced first, so "<" becomes "&lt;" and not "&amp;lt;". Quotes are left as
		' they are.
		thisXML = thisXML.Replace("&", "&amp;")
		thisXML = thisXML.Replace("<", "&lt;")
		thisXML = thisXML.Replace(">", "&gt;")
		Return thisXML
	End Function
	''' <summary>
	''' Appends to debug.txt on the desktop only while the form's debug flag is on. It returns True
	''' either way, and each call opens and closes the file.
	''' </summary>
	Public Shared Function write_debug(ByVal line As String)
		If My.Forms.AccountingLinkMain.debug Then
			Dim fs As New StreamWriter((CStr(My.Computer.FileSystem.SpecialDirectories.Desktop) + "\debug.txt"), True)
			fs.WriteLine(line)
			fs.Close()
		End If
		Return True
	End Function
	''' <summary>
	''' Writes to one log per selected company, with spaces in the name turned into underscores: "My
	''' Co" gives talreVo_to_MYOB_importlog_My_Co.txt. When the company list is not empty, it needs
	''' an item to be selected, since Items.Item(-1) throws.
	''' </summary>
	Public Function write_importlog(ByVal line As String)
		If My.Forms.AccountingLinkMain.cb_talrevo_company.Items.Count > 0 Then
			Dim curIdx As Integer = My.Forms.AccountingLinkMain.cb_talrevo_company.SelectedIndex
			Dim curStr As String = My.Forms.AccountingLinkMain.cb_talrevo_company.Items.Item(curIdx).ToString
			Dim fs As New StreamWriter((CStr(My.Computer.FileSystem.SpecialDirectories.Desktop) + "\talreVo_to_MYOB_importlog_" + curStr.Replace(" ", "_") + ".txt"), True)
			fs.WriteLine(line)
			fs.Close()
		Else

			Dim fs As New StreamWriter((CStr(My.Computer.FileSystem.SpecialDirectories.Desktop) + "\talreVo_to_MYOB_importlog.txt"), True)
			fs.WriteLine(line)
			fs.Close()
		End If
		Return True
	End Function

	Public Function correctXML(ByVal line As String)
		Try
			If Not line Is Nothing Then
				' Decoding then encoding stops existing entities being escaped twice: "a &amp; b"
				' becomes "a & b" and then "a &amp; b" again. decodeXML also strips control
				' characters. Any exception leaves line as far as it got.
				line = CStr(decodeXML(line))
				line = CStr(encodeXML(line))
			End If
		Catch ex As Exception
		End Try
		Return line
	End Function
	''' <summary>
	''' With specialonly set, only the character stripping below runs and entities are left as they
	''' are.
	''' </summary>
	Public Function decodeXML(ByVal line As String, Optional ByVal specialonly As Boolean = False)
		Try
			If Not line Is Nothing Then
				If Not specialonly Then

					line = line.Replace("&#039;", "'")
					line = line.Replace("&quot;", Chr(34))
					line = line.Replace("&lt;", "<")
					line = line.Replace("&gt;", ">")
					line = line.Replace("&#96;", "`")
					line = line.Replace("&#35;", "#")
					line = line.Replace("&#37;", "%")
					line = line.Replace("&#94;", "^")
					line = line.Replace("&#33;", "!")
					line = line.Replace("&#45;", "-")
					line = line.Replace("&#44;", ",")
					line = line.Replace("&#47;", "/")
					line = line.Replace("&#61;", "=")
					line = line.Replace("&#64;", "@")
					line = line.Replace("&#63;", "?")
					' "&amp;" is decoded last, so "&amp;lt;" becomes "&lt;" and not "<". "<br />"
					' is replaced after "&lt;" and "&gt;" are decoded, so an encoded break also
					' becomes a space.
					line = line.Replace("&amp;", "&")
					line = line.Replace("<br />", " ")

				End If


				' Removes control characters 0 to 31 apart from 10 and 13, so line feeds and
				' carriage returns survive.
				For i As Int32 = 0 To 9
					line = line.Replace(Chr(i), "")
				Next

				For i As Int32 = 11 To 12
					line = line.Replace(Chr(i), "")
				Next

				For i As Int32 = 14 To 31
					line = line.Replace(Chr(i), "")
				Next

				line = line.Replace(Chr(127), "")

				' VB's Chr maps 128 to 255 through the current ANSI code page, so which characters
				' are removed here depends on that code page.
				For i As Int32 = 128 To 255
					line = line.Replace(Chr(i), "")
				Next
				' Pipes become hyphens, so no "|" is left in the returned text.
				line = line.Replace("|", "-")

			End If
		Catch ex As Exception

		End Try
		Return line
	End Function

	''' <summary>
	''' Doubles each single quote, so "O'Neil" becomes "O''Neil". Nothing comes back as Nothing
	''' unchanged.
	''' </summary>
	Public Function fix_sql(ByVal sql As String)
		Dim fsql As String = sql
		Try
			If Not sql Is Nothing Then
				fsql = sql.Replace("'", "''")
			End If
		Catch ex As Exception

		End Try
		Return fsql
	End Function

	''' <summary>
	''' Escapes more characters than encodeXML does, and decodeXML reverses each of them. "&amp;"
	''' must go first and "#" second: later replacements produce text such as "&amp;#45;", which
	''' must not be escaped again. For example, "a-b" becomes "a&amp;#45;b".
	''' </summary>
	Public Function replace_chars(ByVal line As String)
		line = line.Replace("&", "&amp;")
		line = line.Replace("#", "&#35;")
		line = line.Replace("'", "&#039;")
		line = line.Replace(Chr(34), "&quot;")
		line = line.Replace("<", "&lt;")
		line = line.Replace(">", "&gt;")

		line = line.Replace("`", "&#96;")
		line = line.Replace("%", "&#37;")
		line = line.Replace("^", "&#94;")
		line = line.Replace("!", "&#33;")
		line = line.Replace("-", "&#45;")
		line = line.Replace(",", "&#44;")
		line = line.Replace("/", "&#47;")
		line = line.Replace("=", "&#61;")
		line = line.Replace("@", "&#64;")
		line = line.Replace("?", "&#63;")
		Return line
	End Function
	''' <summary>
	''' The install folder, as get_path gives it.
	''' </summary>
	Public path As String = get_path()
	''' <summary>
	''' BaseDirectory ends in a path separator, and the last character is cut off: "C:\App\" gives
	''' "C:\App".
	''' </summary>
	Public Function get_path()
		Dim AppPath As String = System.AppDomain.CurrentDomain.BaseDirectory
		Return AppPath.Substring(0, AppPath.Length - 1)
	End Function

	''' <summary>
	''' Copies the history text into holdLog, then shows either the full history (index 0) or only
	''' the lines tagged for the chosen index. A line is kept when its fifth space-separated word
	''' equals one of the tags exactly, as "[error]" in "a b c d [error] text". An index outside 0
	''' to 5 leaves the tag list empty, so the filtered box is cleared and stays empty, and
	''' visibility is left as it was.
	''' </summary>
	Public Sub filterLogs()
		My.Forms.AccountingLinkMain.holdLog = My.Forms.AccountingLinkMain.txt_history.Text
		Dim searches As New ArrayList
		Dim useText As Boolean = True
		Select Case My.Forms.AccountingLinkMain.cb_history_filter.SelectedIndex
			Case 0
				My.Forms.AccountingLinkMain.txt_history.Visible = True
				My.Forms.AccountingLinkMain.txt_filtered.Visible = False
				useText = False
			Case 1
				My.Forms.AccountingLinkMain.txt_filtered.Visible = True
				My.Forms.AccountingLinkMain.txt_history.Visible = False
				searches.Add("[tran_success]")
				searches.Add("[tran_ver_success]")
				searches.Add("[tran_flag_success]")
			Case 2
				My.Forms.AccountingLinkMain.txt_filtered.Visible = True
				My.Forms.AccountingLinkMain.txt_history.Visible = False
				searches.Add("[tran_fail]")
				searches.Add("[tran_ver_fail]")
				searches.Add("[tran_flag_fail]")
			Case 3
				My.Forms.AccountingLinkMain.txt_filtered.Visible = True
				My.Forms.AccountingLinkMain.txt_history.Visible = False
				searches.Add("[warning]")
			Case 4
				My.Forms.AccountingLinkMain.txt_filtered.Visible = True
				My.Forms.AccountingLinkMain.txt_history.Visible = False
				searches.Add("[error]")
				searches.Add("[app_warning]")
			Case 5
				My.Forms.AccountingLinkMain.txt_filtered.Visible = True
				My.Forms.AccountingLinkMain.txt_history.Visible = False
				searches.Add("[app_info]")

		End Select
		Try
			If useText Then
				Dim newString As String = ""
				My.Forms.AccountingLinkMain.txt_filtered.Clear()
				Dim logLines() As String
				logLines = My.Forms.AccountingLinkMain.holdLog.Split(Chr(10))
				For Each logLine In logLines
					Dim lineParts() As String = logLine.Split(" ")
					If 4 < lineParts.Length Then
						If searches.Contains(lineParts(4)) Then
							newString = newString & logLine + Chr(13) + Chr(10)
						End If
					End If
				Next
				My.Forms.AccountingLinkMain.txt_filtered.AppendText(newString)
			End If
		Catch ex As Exception

		End Try

	End Sub
	Public Sub filterALLLogFiles()
		Dim files As String() = Directory.GetFiles(My.Forms.AccountingLinkMain.Log_file_Dir, "*.log")
		For Each file In files
		Next

	End Sub
	''' <summary>
	''' Keeps each history line that contains TextBox1's text, case-sensitively. With an empty
	''' search, IndexOf("") gives 0, so every line is copied into the filtered box, which stays
	''' hidden.
	''' </summary>
	Public Sub filterLogsText()
		My.Forms.AccountingLinkMain.holdLog = My.Forms.AccountingLinkMain.txt_history.Text


		If My.Forms.AccountingLinkMain.TextBox1.Text <> "" Then
			My.Forms.AccountingLinkMain.txt_history.Visible = False
			My.Forms.AccountingLinkMain.txt_filtered.Visible = True
		Else
			My.Forms.AccountingLinkMain.txt_history.Visible = True
			My.Forms.AccountingLinkMain.txt_filtered.Visible = False
		End If
		Dim newString As String = ""
		My.Forms.AccountingLinkMain.txt_filtered.Clear()
		Dim logLines() As String
		logLines = My.Forms.AccountingLinkMain.holdLog.Split(Chr(10))
		For Each logLine In logLines
			If logLine.IndexOf(My.Forms.AccountingLinkMain.TextBox1.Text) >= 0 Then newString = newString & logLine + Chr(13) + Chr(10)

		Next
		My.Forms.AccountingLinkMain.txt_filtered.AppendText(newString)
	End Sub
	''' <summary>
	''' Builds the current date as year-month-day with two-digit month and day: month 3 and day 5
	''' give "-03-05" at the end.
	''' </summary>
	Public Shared Function getLogFileName()
		Dim nowMonth, nowDay, nowYear As String
		nowMonth = Now.Month.ToString
		If nowMonth.Length = 1 Then
			nowMonth = "0" & nowMonth
		End If
		nowDay = Now.Day.ToString
		If nowDay.Length = 1 Then
			nowDay = "0" & nowDay
		End If
		nowYear = Now.Year.ToString
		Return (nowYear + "-" + nowMonth + "-" + nowDay).Replace("/", "-").Replace(":", "-")
	End Function
	''' <summary>
	''' Loads today's log from settingsPath\Logs into the history box and resets the filter to show
	''' everything. If the file does not exist, the box and label are left untouched.
	''' </summary>
	Public Sub openLogFile()
		Dim logFileName As String = getLogFileName()
		If File.Exists(My.Forms.AccountingLinkMain.settingsPath + "\Logs\" + logFileName + ".log") Then
			My.Forms.AccountingLinkMain.txt_history.Clear()
			Dim realLogFile As String = My.Forms.AccountingLinkMain.settingsPath + "\Logs\" + logFileName + ".log"
			realLogFile = IO.Path.GetFileName(realLogFile)
			Try
				' The file name without ".log" is parsed as a date for the label. If parsing
				' fails, the label shows the bare file name.
				My.Forms.AccountingLinkMain.lbl_logDate.Text = FormatDateTime(CDate(realLogFile.Substring(0, realLogFile.Length - 4)), DateFormat.ShortDate)
			Catch ex As Exception
				My.Forms.AccountingLinkMain.lbl_logDate.Text = realLogFile
			End Try
			My.Forms.AccountingLinkMain.cb_history_filter.SelectedIndex = 0
			If File.Exists(My.Forms.AccountingLinkMain.settingsPath + "\Logs\" + logFileName + ".log") Then
				Dim FileReader As StreamReader = File.OpenText(My.Forms.AccountingLinkMain.settingsPath + "\Logs\" + logFileName + ".log")

				My.Forms.AccountingLinkMain.txt_history.AppendText(FileReader.ReadToEnd)
				FileReader.Close()
			End If


		End If
	End Sub

	''' <summary>
	''' Replaces only the first match: ReplaceFirst("a-b-c", "-", "+") gives "a+b-c". An empty
	''' search matches at 0, so replace is put in front of the text.
	''' </summary>
	Public Function ReplaceFirst(text As String, search As String, replace As String) As String
		Dim pos As Integer = text.IndexOf(search)
		If pos < 0 Then
			Return text
		End If
		Return text.Substring(0, pos) & replace & text.Substring(pos + search.Length)
	End Function
	''' <summary>
	''' Rebuilds cb_hosts from the HOSTS section, with hostKeys kept in step so each key name sits
	''' at the same index as its value. fillingHosts stays True for as long as the list is being
	''' rebuilt.
	''' </summary>
	Public Sub fillMultiHostDropdown()
		My.Forms.AccountingLinkMain.fillingHosts = True
		My.Forms.AccountingLinkMain.hostKeys.Clear()
		My.Forms.AccountingLinkMain.cb_hosts.Items.Clear()
		Dim singleHostname As String = ""
		If My.Forms.AccountingLinkMain.parsedData.Sections.ContainsSection("HOSTS") Then
			For Each key In My.Forms.AccountingLinkMain.parsedData("HOSTS")

				My.Forms.AccountingLinkMain.cb_hosts.Items.Add(key.Value)
				My.Forms.AccountingLinkMain.hostKeys.Add(key.KeyName)
				singleHostname = key.Value
			Next
		End If
		' Index 0 is selected only when there is at least one HOSTS entry.
		If My.Forms.AccountingLinkMain.cb_hosts.Items.Count > 0 Then My.Forms.AccountingLinkMain.cb_hosts.SelectedIndex = 0
		' The selection is then set to the position of LOGIN's HOSTID among the key names. When
		' HOSTID is not found, IndexOf gives -1, which overrides the index 0 set above.
		My.Forms.AccountingLinkMain.cb_hosts.SelectedIndex = My.Forms.AccountingLinkMain.hostKeys.IndexOf(My.Forms.AccountingLinkMain.parsedData("LOGIN")("HOSTID"))
		' With one host or none, the combo box is hidden and the label shows the last value read,
		' or "" if HOSTS is empty.
		If My.Forms.AccountingLinkMain.cb_hosts.Items.Count > 1 Then
			My.Forms.AccountingLinkMain.cb_hosts.Enabled = True
			My.Forms.AccountingLinkMain.cb_hosts.Visible = True
			My.Forms.AccountingLinkMain.lbl_talrevo_host_address.Visible = False

		Else
			My.Forms.AccountingLinkMain.cb_hosts.Enabled = False
			My.Forms.AccountingLinkMain.cb_hosts.Visible = False
			My.Forms.AccountingLinkMain.lbl_talrevo_host_address.Visible = True
			My.Forms.AccountingLinkMain.lbl_talrevo_host_address.Text = singleHostname
		End If
		My.Forms.AccountingLinkMain.fillingHosts = False
	End Sub
	''' <summary>
	''' Looks up the item chosen for a tax code under the key type + "ItemSelection_" + the
	''' upper-case code, in the section "&lt;host&gt;_&lt;company&gt;". For example, code "x" with
	''' type "sales" reads salesItemSelection_X. Names are matched case-insensitively against
	''' TaxItems, and the Name or the ListID is returned depending on returnName.
	''' </summary>
	Public Function getQBItem(ByVal taxCode As String, Optional type As String = "sales", Optional ByVal taxAmount As Double = 0.0, Optional returnName As Boolean = False)
		Dim useName As String = ""
		If Not String.IsNullOrEmpty(taxCode) Then
			Try
				useName = CStr(iniLoad(My.Forms.AccountingLinkMain.talreVoConnectionInfo.host + "_" + My.Forms.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, type + "ItemSelection_" + taxCode.ToUpper))
			Catch ex As Exception
			End Try
			If Not String.IsNullOrEmpty(useName) Then
				For Each itm In My.Forms.AccountingLinkMain.QBHostInfo.TaxItems
					If itm.Name.ToLower = useName.ToLower Then
						If returnName Then Return itm.Name
						Return itm.ListID
					End If
				Next
			End If
		End If
		' If nothing matches, a default is used. Only the exact type "sales" takes the sales
		' defaults; any other type takes the purchase ones. A non-zero taxAmount picks the taxed
		' item, and zero picks the no-tax item.
		If type = "sales" Then
			If Not taxAmount = 0.0 Then
				If returnName Then Return My.Forms.AccountingLinkMain.QBHostInfo.ItemDefaultSales.Name
				Return My.Forms.AccountingLinkMain.QBHostInfo.ItemDefaultSales.ListID
			Else
				If returnName Then Return My.Forms.AccountingLinkMain.QBHostInfo.ItemDefaultNoTaxSales.Name
				Return My.Forms.AccountingLinkMain.QBHostInfo.ItemDefaultNoTaxSales.ListID
			End If
		Else
			If Not taxAmount = 0.0 Then
				If returnName Then Return My.Forms.AccountingLinkMain.QBHostInfo.ItemDefaultPurchase.Name
				Return My.Forms.AccountingLinkMain.QBHostInfo.ItemDefaultPurchase.ListID
			Else
				If returnName Then Return My.Forms.AccountingLinkMain.QBHostInfo.ItemDefaultNoTaxPurchase.Name
				Return My.Forms.AccountingLinkMain.QBHostInfo.ItemDefaultNoTaxPurchase.ListID
			End If

		End If

	End Function
	Public Function disable_buttons()
		My.Forms.AccountingLinkMain.btn_post_data.Enabled = False
		My.Forms.AccountingLinkMain.btn_load_data.Enabled = False
		My.Forms.AccountingLinkMain.btn_search_data.Enabled = False
		My.Forms.AccountingLinkMain.btn_exit.Enabled = False
		My.Forms.AccountingLinkMain.btn_setup_exit.Enabled = False
		My.Forms.AccountingLinkMain.btn_save_settings.Enabled = False
		My.Forms.AccountingLinkMain.btn_test_connection.Enabled = False
		Return True
	End Function
	Public Function enable_buttons()
		' The post button is enabled again only when data has been loaded, unlike the other
		' buttons that disable_buttons turned off.
		If Not My.Forms.AccountingLinkMain.Data_Exists = "No" Then
			My.Forms.AccountingLinkMain.btn_post_data.Enabled = True
		End If

		My.Forms.AccountingLinkMain.btn_load_data.Enabled = True
		My.Forms.AccountingLinkMain.btn_search_data.Enabled = True
		My.Forms.AccountingLinkMain.btn_exit.Enabled = True
		My.Forms.AccountingLinkMain.btn_setup_exit.Enabled = True
		My.Forms.AccountingLinkMain.btn_save_settings.Enabled = True
		My.Forms.AccountingLinkMain.btn_test_connection.Enabled = True
		Return True
	End Function
	Public Function checkRunOnce()
		Try
			' Returns True when RUNONCE parses as False. A missing key, or a value CBool cannot
			' read, throws, and the method then returns False.
			Return (Not CBool(My.Forms.AccountingLinkMain.parsedData("VERSION")("RUNONCE").ToString))
		Catch ex As Exception
			Return False
		End Try
	End Function
	''' <summary>
	''' Adds the section and key when they are missing, sets the value and saves the whole settings
	''' file at once. Errors are swallowed.
	''' </summary>
	Public Sub iniSave(ByVal section As String, ByVal keyVal As String, val As String)
		Try
			' The section "_" is skipped. That is the name getQBItem builds when both host and
			' company are empty.
			If Not section = "_" Then
				If Not My.Forms.AccountingLinkMain.parsedData.Sections.ContainsSection(section.ToString) Then My.Forms.AccountingLinkMain.parsedData.Sections.AddSection(section.ToString)
				If Not My.Forms.AccountingLinkMain.parsedData(section.ToString).ContainsKey(keyVal.ToString) Then My.Forms.AccountingLinkMain.parsedData(section.ToString).AddKey(keyVal.ToString)

				My.Forms.AccountingLinkMain.parsedData(section.ToString)(keyVal.ToString) = val
				My.Forms.AccountingLinkMain.parser.SaveFile(My.Forms.AccountingLinkMain.settingsPath + "\" + My.Forms.AccountingLinkMain.settingsFileName, My.Forms.AccountingLinkMain.parsedData)
			End If
		Catch ex As Exception

		End Try

	End Sub
	''' <summary>
	''' Reloads parsedData from the file on every call, so in-memory edits not saved through iniSave
	''' are lost. A key missing from the section, or a missing section, falls back to the LINK
	''' section. Anything else, including any exception, gives "".
	''' </summary>
	Public Function iniLoad(ByVal section As String, ByVal keyVal As String)
		Dim val As String = ""
		Try
			My.Forms.AccountingLinkMain.parsedData = My.Forms.AccountingLinkMain.parser.LoadFile(My.Forms.AccountingLinkMain.settingsPath + "\" + My.Forms.AccountingLinkMain.settingsFileName)
			If My.Forms.AccountingLinkMain.parsedData.Sections.ContainsSection(section) Then
				If My.Forms.AccountingLinkMain.parsedData(section).ContainsKey(keyVal) Then
					val = My.Forms.AccountingLinkMain.parsedData(section)(keyVal)
				Else
					If My.Forms.AccountingLinkMain.parsedData("LINK").ContainsKey(keyVal) Then
						val = My.Forms.AccountingLinkMain.parsedData("LINK")(keyVal)
					Else
						val = ""
					End If
				End If
			Else
				If My.Forms.AccountingLinkMain.parsedData("LINK").ContainsKey(keyVal) Then
					val = My.Forms.AccountingLinkMain.parsedData("LINK")(keyVal)
				Else
					val = ""
				End If
			End If
		Catch ex As Exception

		End Try
		Return val
	End Function
	''' <summary>
	''' hostKeys and cb_hosts share indexes because fillMultiHostDropdown fills them together.
	''' </summary>
	Public Function getHostKey()
		Dim Key As Integer = 0
		If My.Forms.AccountingLinkMain.isMultiHost AndAlso My.Forms.AccountingLinkMain.cb_hosts.SelectedIndex >= 0 Then
			' The key name is converted to Integer. It is 0 when not multi-host or no host is selected.
			Key = My.Forms.AccountingLinkMain.hostKeys.Item(My.Forms.AccountingLinkMain.cb_hosts.SelectedIndex)
		End If


		Return Key
	End Function

	''' <summary>
	''' Prints whichever of the filtered or full history boxes is visible, one CRLF-terminated line
	''' at a time.
	''' </summary>
	Public Sub doPrint()
		My.Forms.AccountingLinkMain.StringToPrint = ""
		If My.Forms.AccountingLinkMain.txt_filtered.Visible = True Then
			For Each Line In My.Forms.AccountingLinkMain.txt_filtered.Lines
				My.Forms.AccountingLinkMain.StringToPrint += Line + Chr(13) + Chr(10)
			Next
		Else
			For Each Line In My.Forms.AccountingLinkMain.txt_history.Lines
				My.Forms.AccountingLinkMain.StringToPrint += Line + Chr(13) + Chr(10)
			Next
		End If
		My.Forms.AccountingLinkMain.PrintDialog1.AllowCurrentPage = False
		My.Forms.AccountingLinkMain.PrintDialog1.AllowPrintToFile = True
		My.Forms.AccountingLinkMain.PrintDialog1.AllowSelection = True
		My.Forms.AccountingLinkMain.PrintDialog1.AllowSomePages = True
		My.Forms.AccountingLinkMain.PrintDialog1.Document = My.Forms.AccountingLinkMain.PrintDocument1
		If My.Forms.AccountingLinkMain.PrintDialog1.ShowDialog() = DialogResult.OK Then
			Try
				' A print preview leaves its own controller on the document; printing takes a plain one.
				My.Forms.AccountingLinkMain.PrintDocument1.PrintController = New Printing.StandardPrintController()
				My.Forms.AccountingLinkMain.PrintDocument1.Print()
			Catch ex As Exception
				MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Print Error")
			End Try
		End If
	End Sub
	''' <summary>
	''' Draws as much of StringToPrint as fits within the page margins, keeps the rest for the next
	''' page and asks for another page while text is left.
	''' </summary>
	Public Sub doPrintLog(e As Printing.PrintPageEventArgs)
		Dim charactersOnPage As Integer = 0
		Dim linesPerPage As Integer = 0
		Dim printFont As New Font("Courier New", 9)
		' Measuring first gives the number of characters that fit within the margins. That count
		' is then cut off the front of StringToPrint.
		e.Graphics.MeasureString(My.Forms.AccountingLinkMain.StringToPrint, printFont, e.MarginBounds.Size, StringFormat.GenericTypographic, charactersOnPage, linesPerPage)
		e.Graphics.DrawString(My.Forms.AccountingLinkMain.StringToPrint, printFont, Brushes.Black, e.MarginBounds, StringFormat.GenericTypographic)
		My.Forms.AccountingLinkMain.StringToPrint = My.Forms.AccountingLinkMain.StringToPrint.Substring(charactersOnPage)
		' Stopping when no characters fit keeps a too-small margin area from asking for pages
		' forever.
		e.HasMorePages = charactersOnPage > 0 And My.Forms.AccountingLinkMain.StringToPrint.Length > 0
	End Sub
	''' <summary>
	''' Unlike doPrint, this always takes the full history, even while the filtered box is showing.
	''' </summary>
	Public Sub doPrintPreview()
		My.Forms.AccountingLinkMain.StringToPrint = ""
		For Each Line In My.Forms.AccountingLinkMain.txt_history.Lines
			My.Forms.AccountingLinkMain.StringToPrint += Line + Chr(13) + Chr(10)
		Next

		Try

			My.Forms.AccountingLinkMain.PrintPreviewDialog1.ShowDialog()

		Catch ex As Exception
			MessageBox.Show(ex.Message)
		End Try
	End Sub
	Public Function ValidateCertificate(sender As Object, certificate As X509Certificate, chain As X509Chain, sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean

		' Accepts the server certificate only when no SSL policy errors were reported.
		Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
	End Function

End Class
