Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

    Public Sub process_suppliers_v11(ByVal supplierData As IList(Of AccPayResult))
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Suppliers and Contractors")
        End If


        Dim supplier_count = 0
        If supplierData.Count > 0 Then
            For Each supplier As AccPayResult In supplierData

                Dim qbData As New Collections.Specialized.NameValueCollection

                Dim contact_type As String = supplier.Type
                Dim warning_message As String = ""

                ' Type is matched with Contains, so any type text holding "Contractor" is dropped
                ' while the contractors box is clear, even if it also holds "Supplier", because
                ' this branch is tested first. Lowering xml_contractor_count and datatotalcount
                ' keeps the expected totals equal to the rows actually shown.
                If AccountingLinkMain.cb_contractors.Checked = False And contact_type.Contains("Contractor") = True Then
                    AccountingLinkMain.xml_contractor_count -= 1
                    datatotalcount -= 1
                    '' contractor is removed if its not checked
                ElseIf AccountingLinkMain.cb_suppliers.Checked = False And contact_type.Contains("Supplier") = True Then
                    AccountingLinkMain.xml_supplier_count -= 1
                    datatotalcount -= 1
                    '' supplier is removed if its not checked
                Else
                    ' supplier_count counts only kept records and is what update_label receives,
                    ' so skipped records never move the progress figure.
                    supplier_count = supplier_count + 1

                    ' This test is an exact match, unlike the Contains tests above: "Supplier"
                    ' goes to supplierIDs, while any other kept type, such as "Contractor", goes
                    ' to contractorIDs.
                    If contact_type = "Supplier" Then
                        AccountingLinkMain.supplierIDs.Add(supplier.AccPayContactID)
                    Else
                        AccountingLinkMain.contractorIDs.Add(supplier.AccPayContactID)
                    End If


                    Dim data As New Collections.Specialized.NameValueCollection
                    data = getPaymentTerms(supplier.PaymentTerm, supplier.PaymentTermType)
                    Dim DaysDue As String = data("BalanceDueDays")
                    Dim EndOfCurrentMonth As String = data("PaymentIsDue")
                    Dim newTaxNumber As New Collections.Specialized.NameValueCollection
                    ' Each formatter returns a collection with "newValue", which is written back
                    ' onto the record, and "warning". Because the value is written back, the tax
                    ' registration number set further down uses the formatted tax number.
                    newTaxNumber = formatABN(supplier.TaxNumber)
                    supplier.TaxNumber = newTaxNumber("newValue")
                    ' A missing "warning" key gives Nothing, and VB string comparison treats
                    ' Nothing as equal to "", so a missing key adds no warning line.
                    If newTaxNumber("warning") <> "" Then
                        warning_message &= newTaxNumber("warning") & vbNewLine
                    End If
                    Dim newBSBNumber As New Collections.Specialized.NameValueCollection
                    newBSBNumber = formatBSB(supplier.BSB)
                    supplier.BSB = newBSBNumber("newValue")
                    If newBSBNumber("warning") <> "" Then
                        warning_message &= newBSBNumber("warning") & vbNewLine
                    End If
                    Dim newAccountNo As New Collections.Specialized.NameValueCollection
                    newAccountNo = formatAccountNo(supplier.AccountNo)
                    supplier.AccountNo = newAccountNo("newValue")
                    If newAccountNo("warning") <> "" Then
                        warning_message &= newAccountNo("warning") & vbNewLine
                    End If


                    Dim Individual As Boolean = False

                    ' A comma after the first character is required. Split with no delimiter
                    ' splits on spaces, so only two-word text reaches the Substring calls. For
                    ' example, "Smith, John" has its comma at 5, which gives Surname "Smith" and
                    ' Firstname "John", starting two characters after the comma. Any exception,
                    ' such as one from a Nothing name, is swallowed and Individual stays False.
                    Try
                        'mantis 2079
                        Dim spacelocation As Integer = supplier.AccPayContactName.IndexOf(",")
                        If spacelocation > 0 Then
                            Dim nametype As String() = Split(supplier.AccPayContactName)
                            If nametype.Length = 2 Then
                                Dim Firstname As String = supplier.AccPayContactName.Substring(spacelocation + 2)
                                Dim Surname As String = supplier.AccPayContactName.Substring(0, spacelocation)
                            End If
                        End If
                    Catch ex As Exception

                    End Try


                    Dim Client As New QBXMLSupplier
                    Dim original_name = common.correctXML(supplier.AccPayContactName)
                    Dim real_name = common.decodeXML(supplier.AccPayContactName, False)

                    ' A name over 41 characters keeps only its first 41; a 50-character name loses
                    ' its last 9. This warning gets no newline, so a following warning runs on the
                    ' same line.
                    If supplier.AccPayContactName.Length > 41 Then
                        supplier.AccPayContactName = supplier.AccPayContactName.Substring(0, 41)
                        warning_message &= supplier.Type & " Name truncated to " & supplier.AccPayContactName
                    End If


                    Client.Name = common.correctXML(supplier.AccPayContactName)
                    Client.CompanyName = common.correctXML(supplier.AccPayContactName)



                    ' CDbl turns the host's supported version text into a number. At 11.0 or
                    ' above, both the vendor (mailing) and ship (home) addresses are filled; below
                    ' 11.0, only the vendor address is filled.
                    If CDbl(AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion) >= 11.0 Then
                        '-------------------------------- Adding with qbxml 11.0, added an addressblock.
                        '-------------------------------- Add Client addresses.


                        Dim HomeAddress As New Collections.Specialized.NameValueCollection
                        ' The returned collection is read by the keys Address1 to Address4 and
                        ' warning; "Site" and "Mailing" choose which kind of address is formatted.
                        HomeAddress = myobAddressFormat(supplier.HomeAddress, "Site")


                        ' Address warnings are appended without a newline, unlike the tax, BSB and
                        ' account warnings above.
                        If HomeAddress("warning") <> "" Then
                            warning_message &= HomeAddress("warning")
                        End If

                        Dim mailAddress As New Collections.Specialized.NameValueCollection
                        mailAddress = myobAddressFormat(supplier.MailAddress, "Mailing")
                        If mailAddress("warning") <> "" Then
                            warning_message &= mailAddress("warning")
                        End If

                        Client.VendorAddress = New QBXMLAddress


                        Dim ClientNameAsAddressLine1 As Boolean = True
                        If mailAddress("Address1").Length > 41 Then
                            mailAddress("Address1") = mailAddress("Address1").Substring(0, 41)
                            warning_message &= "Client Mail Address Line 1 truncated to " & mailAddress("Address1")
                        End If
                        If mailAddress("Address2").Length > 41 Then
                            mailAddress("Address2") = mailAddress("Address2").Substring(0, 41)
                            warning_message &= "Client Mail Address Line 2 truncated to " & mailAddress("Address2")
                        End If
                        If ClientNameAsAddressLine1 = False Then
                            If mailAddress("Address3").Length > 41 Then
                                mailAddress("Address3") = mailAddress("Address3").Substring(0, 41)
                                warning_message &= "Client Mail Address Line 3 truncated to " & mailAddress("Address3")
                            End If
                        End If

                        ' Example: name "Acme Pty Ltd" with mail lines "1 Main St" and "Unit 2"
                        ' gives Addr1 "Acme Pty Ltd", Addr2 "1 Main St" and Addr3 "Unit 2".
                        Client.VendorAddress.Addr1 = If(ClientNameAsAddressLine1 = True, original_name, mailAddress("Address1"))
                        Client.VendorAddress.Addr2 = If(ClientNameAsAddressLine1 = True, mailAddress("Address1"), mailAddress("Address2"))
                        Client.VendorAddress.Addr3 = If(ClientNameAsAddressLine1 = True, mailAddress("Address2"), mailAddress("Address3"))

                        Client.VendorAddress.City = common.correctXML(supplier.MailSuburb)

                        ' Versions above 3.0 take the state into State; 3.0 and below put it into
                        ' County instead.
                        If CDbl(AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion) > 3.0 Then
                            Client.VendorAddress.State = common.correctXML(supplier.MailState)
                        Else
                            Client.VendorAddress.County = common.correctXML(supplier.MailState)
                        End If
                        Client.VendorAddress.PostalCode = common.correctXML(supplier.MailPostcode)
                        Client.VendorAddress.Country = common.correctXML(supplier.MailCountry)


                        Client.ShipAddress = New QBXMLAddress

                        ClientNameAsAddressLine1 = True
                        If HomeAddress("Address1").Length > 41 Then
                            HomeAddress("Address1") = HomeAddress("Address1").Substring(0, 41)
                            warning_message &= "Client Mail Address Line 1 truncated to " & HomeAddress("Address1")
                        End If
                        If HomeAddress("Address2").Length > 41 Then
                            HomeAddress("Address2") = HomeAddress("Address2").Substring(0, 41)
                            warning_message &= "Client Mail Address Line 2 truncated to " & HomeAddress("Address2")
                        End If
                        If HomeAddress("Address3").Length > 41 Then
                            HomeAddress("Address3") = HomeAddress("Address3").Substring(0, 41)
                            warning_message &= "Client Mail Address Line 3 truncated to " & HomeAddress("Address3")
                        End If
                        If ClientNameAsAddressLine1 = False Then
                            If HomeAddress("Address4").Length > 41 Then
                                HomeAddress("Address4") = HomeAddress("Address4").Substring(0, 41)
                                warning_message &= "Client Mail Address Line 4 truncated to " & HomeAddress("Address4")
                            End If
                        End If

                        Client.ShipAddress.Addr1 = If(ClientNameAsAddressLine1 = True, original_name, HomeAddress("Address1"))
                        Client.ShipAddress.Addr2 = If(ClientNameAsAddressLine1 = True, HomeAddress("Address1"), HomeAddress("Address2"))
                        Client.ShipAddress.Addr3 = If(ClientNameAsAddressLine1 = True, HomeAddress("Address2"), HomeAddress("Address3"))
                        Client.ShipAddress.Addr4 = If(ClientNameAsAddressLine1 = True, HomeAddress("Address3"), HomeAddress("Address4"))
                        Client.ShipAddress.City = supplier.HomeSuburb


                        If CDbl(AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion) > 3.0 Then
                            Client.ShipAddress.State = common.correctXML(supplier.HomeState)
                        Else
                            Client.ShipAddress.County = common.correctXML(supplier.HomeState)
                        End If
                        Client.ShipAddress.PostalCode = common.correctXML(supplier.HomePostcode)
                        Client.ShipAddress.Country = common.correctXML(supplier.HomeCountry)

                    Else

                        '-------------------------------- Adding with qbxml 10.0 , added an address string.
                        Dim mailAddress As New Collections.Specialized.NameValueCollection
                        ' Below 11.0 the home address is never read, so this code leaves
                        ' ShipAddress unset and the layout matches the vendor address in the
                        ' branch above.
                        mailAddress = myobAddressFormat(supplier.MailAddress, "Mailing")
                        If mailAddress("warning") <> "" Then
                            warning_message &= mailAddress("warning")
                        End If


                        Client.VendorAddress = New QBXMLAddress


                        Dim ClientNameAsAddressLine1 As Boolean = True
                        If mailAddress("Address1").Length > 41 Then
                            mailAddress("Address1") = mailAddress("Address1").Substring(0, 41)
                            warning_message &= "Client Mail Address Line 1 truncated to " & mailAddress("Address1")
                        End If
                        If mailAddress("Address2").Length > 41 Then
                            mailAddress("Address2") = mailAddress("Address2").Substring(0, 41)
                            warning_message &= "Client Mail Address Line 2 truncated to " & mailAddress("Address2")
                        End If
                        If ClientNameAsAddressLine1 = False Then
                            If mailAddress("Address3").Length > 41 Then
                                mailAddress("Address3") = mailAddress("Address3").Substring(0, 41)
                                warning_message &= "Client Mail Address Line 3 truncated to " & mailAddress("Address3")
                            End If
                        End If


                        Client.VendorAddress.Addr1 = If(ClientNameAsAddressLine1 = True, original_name, mailAddress("Address1"))
                        Client.VendorAddress.Addr2 = If(ClientNameAsAddressLine1 = True, mailAddress("Address1"), mailAddress("Address2"))
                        Client.VendorAddress.Addr3 = If(ClientNameAsAddressLine1 = True, mailAddress("Address2"), mailAddress("Address3"))

                        Client.VendorAddress.City = common.correctXML(supplier.MailSuburb)

                        If CDbl(AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion) > 3.0 Then
                            Client.VendorAddress.State = common.correctXML(supplier.MailState)
                        Else
                            Client.VendorAddress.County = common.correctXML(supplier.MailState)
                        End If
                        Client.VendorAddress.PostalCode = common.correctXML(supplier.MailPostcode)
                        Client.VendorAddress.Country = common.correctXML(supplier.MailCountry)

                    End If


                    Client.Phone = common.correctXML(supplier.Phone1)
                    Client.Fax = common.correctXML(supplier.Fax)
                    Client.Email = common.correctXML(supplier.Email)
                    Client.AccountNumber = common.correctXML(supplier.Account)

                    Dim paymentTermSet As String = ""
                    ' get_terms maps the term value and type to a terms name; an empty result
                    ' leaves FullName as "", but TermsRef is always created.
                    Dim cTerms As String = get_terms(supplier.PaymentTerm, supplier.PaymentTermType)
                    If cTerms <> "" Then
                        paymentTermSet = cTerms
                    End If


                    Client.TermsRef = New QBXMLListType
                    Client.TermsRef.FullName = paymentTermSet

                    'Mantis 1526 Currency required on QB multicurrency enabled lists
                    If AccountingLinkMain.QBHostInfo.SupportsMultiCurrency = True And AccountingLinkMain.cb_multiple_currencies.Checked = True Then

                        If supplier.Currency <> "" Then
                            Client.CurrencyRef = New QBXMLListType
                            Client.CurrencyRef.ListID = AccountingLinkMain.getQBCurrency(supplier.Currency)
                        End If

                    End If

                    Dim TaxCode As String = supplier.TaxCode

                    ' The grid text is the decoded full name followed by any warnings on later
                    ' lines. TrimEnd drops the newline left by the last warning.
                    Dim supplier_data As String = real_name

                    If warning_message <> "" Then
                        supplier_data &= vbNewLine & warning_message.TrimEnd
                    End If


                    ' Tax is compared as the text "1", and only UK or CA country modes get a tax
                    ' code and tax registration number. The number used is the one formatted
                    ' earlier.
                    If supplier.Tax = "1" And (AccountingLinkMain.QBHostInfo.CountryMode = "UK" Or AccountingLinkMain.QBHostInfo.CountryMode = "CA") Then
                        Client.SalesTaxCodeRef = New QBXMLListType
                        Client.SalesTaxCodeRef.FullName = TaxCode
                        Client.TaxRegistrationNumber = supplier.TaxNumber
                    End If



                    ' The stored XML is a VendorAdd request built from Client. Individual is
                    ' always False at this point and, being Boolean, is added to the collection as
                    ' the text "False".
                    qbData.Add("XML", common.generateQBXML(Client, "VendorAdd"))
                    qbData.Add("JSON", supplier.json)
                    qbData.Add("isIndividual", Individual)
                    qbData.Add("Name", real_name)
                    qbData.Add("RecordNumber", supplier.AccPayContactID)
                    qbData.Add("Type", contact_type)


                    ' Suppliers and contractors are tagged "B" in this column, against "C" for
                    ' employees, and the row keeps both qbData and the Client object.
                    AccountingLinkMain.dgv_view_data.Rows.Add(contact_type, supplier_data, True, False, supplier.AccPayContactID, qbData, "B", Client)

                    ' The log text is decoded from AccPayContactName after the 41-character cut,
                    ' so it can be shorter than the grid name. DoEvents lets the form repaint and
                    ' show the new count during a long list.
                    common.writeLogToTalreVo(common.decodeXML(supplier.AccPayContactName, False) & " - " & supplier.AccPayContactID, contact_type, "Downloaded", AppLogEnum.Success_Result, "")
                    update_label(True, supplier_count)
                    Application.DoEvents()

                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Every employee becomes a grid row; there is no checkbox filter as there is for suppliers.
    ''' The DOB and DOC dates and the home address are reformatted, the name is split into first,
    ''' middle and last parts with QB length limits, and an EmployeeAdd XML request is stored with
    ''' the raw JSON. Warnings from each step go under the name in the grid.
    ''' </summary>
    Public Sub process_employees_v11(ByVal employeeData As IList(Of EmployeeResult))
        ''--------------------------------------------------------------------- Process Employees
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Employee")
        End If
        Dim employee_count As Integer = 0
        ' An empty list adds no rows and leaves the count at zero.
        If employeeData.Count > 0 Then
            For Each employee As EmployeeResult In employeeData

                Dim qbData As New Collections.Specialized.NameValueCollection

                Dim warning_message As String = ""
                employee_count = employee_count + 1
                ' Every employee ID is recorded, since nothing in this loop skips a record.
                AccountingLinkMain.employeeIDs.Add(employee.EmployeeID)

                Dim HomeAddress As New Collections.Specialized.NameValueCollection
                ' Only the home ("Site") address is formatted for employees; no mailing address is
                ' read.
                HomeAddress = myobAddressFormat(employee.HomeAddress, "Site")
                If HomeAddress("warning") <> "" Then
                    warning_message &= HomeAddress("warning")
                End If
                'Mantis 1496
                Dim newDOB As New Collections.Specialized.NameValueCollection
                ' The formatted dates are written back onto DOC and DOB, and those values later
                ' become HiredDate and BirthDate.
                newDOB = formatDate(employee.DOB, False)
                employee.DOB = newDOB("newValue")
                If newDOB("warning") <> "" Then
                    warning_message &= newDOB("warning") & vbNewLine
                End If
                Dim newDOC As New Collections.Specialized.NameValueCollection
                newDOC = formatDate(employee.DOC, False)
                employee.DOC = newDOC("newValue")
                If newDOC("warning") <> "" Then
                    warning_message &= newDOC("warning") & vbNewLine
                End If
                'End Mantis 1496

                Dim Client As New QBXMLEmployee
                'Handle employee first and last names 
                Dim name_parts() As String = employee.EmployeeName.Split(" "c)


                ' Two parts map to first and last name, each cut to 25 characters.
                If name_parts.Length = 2 Then

                    ' Handle first and last name
                    Dim firstname As String = name_parts(0)
                    Dim lastname As String = name_parts(1)
                    If firstname.Length > 25 Then
                        firstname = firstname.Substring(0, 25)
                        warning_message &= "Employee First Name (QB Max length 25 Characters) truncated to " & firstname & vbNewLine
                    End If
                    If lastname.Length > 25 Then
                        lastname = lastname.Substring(0, 25)
                        warning_message &= "Employee Last Name (QB Max length 25 Characters) truncated to " & lastname & vbNewLine
                    End If

                    Client.FirstName = common.correctXML(firstname)
                    Client.LastName = common.correctXML(lastname)

                ElseIf name_parts.Length = 3 Then

                    ' Handle first, middle, and last name
                    Dim firstname As String = name_parts(0)
                    Dim middleName As String = name_parts(1)
                    Dim lastname As String = name_parts(2)

                    If firstname.Length > 25 Then
                        firstname = firstname.Substring(0, 25)
                        warning_message &= "Employee First Name (QB Max length 25 Characters) truncated to " & firstname & vbNewLine
                    End If
                    ' A middle name over 5 characters is reduced to its first character:
                    ' "Elizabeth" becomes "E", while "Ann" is kept whole.
                    If middleName.Length > 5 Then
                        middleName = middleName.Substring(0, 1)
                        warning_message &= "Employee Middle Name truncated to " & middleName & vbNewLine
                    End If
                    If lastname.Length > 25 Then
                        lastname = lastname.Substring(0, 25)
                        warning_message &= "Employee Last Name (QB Max length 25 Characters) truncated to " & lastname & vbNewLine
                    End If

                    Client.FirstName = common.correctXML(firstname)
                    Client.MiddleName = common.correctXML(middleName)
                    Client.LastName = common.correctXML(lastname)
                ElseIf name_parts.Length > 3 Then

                    ' Handle first, middle, and last name
                    Dim firstname As String = name_parts(0)
                    Dim middleName As String = name_parts(1)
                    Dim lastname As String = name_parts(name_parts.Length - 1)

                    If firstname.Length > 25 Then
                        firstname = firstname.Substring(0, 25)
                        warning_message &= "Employee First Name (QB Max length 25 Characters) truncated to " & firstname & vbNewLine
                    End If
                    If middleName.Length > 5 Then
                        middleName = middleName.Substring(0, 1)
                        warning_message &= "Employee Middle Name truncated to " & middleName & vbNewLine
                    End If
                    If lastname.Length > 25 Then
                        lastname = lastname.Substring(0, 25)
                        warning_message &= "Employee Last Name (QB Max length 25 Characters) truncated to " & lastname & vbNewLine
                    End If

                    Client.FirstName = common.correctXML(firstname)
                    Client.MiddleName = common.correctXML(middleName)
                    Client.LastName = common.correctXML(lastname)
                Else
                    ' Only first name provided
                    'Mantis 2079 this code stays the same, people want individuals. 
                    If employee.EmployeeName.Length > 25 Then
                        employee.EmployeeName = employee.EmployeeName.Substring(0, 25)
                        warning_message &= "Employee First Name (QB Max length 25 Characters) truncated to " & employee.EmployeeName & vbNewLine
                    End If
                    ' Unlike the other branches, this first name is set without correctXML.
                    Client.FirstName = employee.EmployeeName
                End If

                ' The 41-character cut comes after the split, so the name parts were taken from
                ' the full text, while PrintAs, the grid name and the log use the cut text.
                If employee.EmployeeName.Length > 41 Then
                    'Mantis mantis2162
                    employee.EmployeeName = employee.EmployeeName.Substring(0, 41)
                    warning_message &= "Employee Name (QB Max length 41 Characters) truncated to " & employee.EmployeeName & vbNewLine
                End If

                Client.EmployeeAddress = New QBXMLAddress

                If HomeAddress("Address1").Length > 41 Then
                    HomeAddress("Address1") = HomeAddress("Address1").Substring(0, 41)
                    warning_message &= "Employee Mail Address Line 1 truncated to " & HomeAddress("Address1") & vbNewLine
                End If
                Client.EmployeeAddress.Addr1 = HomeAddress("Address1")
                If HomeAddress("Address2").Length > 41 Then
                    HomeAddress("Address2") = HomeAddress("Address2").Substring(0, 41)
                    warning_message &= "Employee Mail Address Line 2 truncated to " & HomeAddress("Address2") & vbNewLine
                End If
                Client.EmployeeAddress.Addr2 = HomeAddress("Address2")

                Client.EmployeeAddress.City = common.correctXML(employee.HomeSuburb)
                ' State is filled only when the host Country is "US"; elsewhere only city and
                ' postcode are sent. This tests Country, whereas the supplier tax rule tests
                ' CountryMode.
                If AccountingLinkMain.QBHostInfo.Country = "US" Then
                    Client.EmployeeAddress.State = common.correctXML(employee.HomeState)
                End If
                Client.EmployeeAddress.PostalCode = common.correctXML(employee.HomePostcode)
                Client.PrintAs = common.correctXML(employee.EmployeeName)
                Client.Phone = common.correctXML(employee.Phone1)
                Client.Mobile = common.correctXML(employee.Mobile)
                Client.Fax = common.correctXML(employee.Fax)
                Client.Email = common.correctXML(employee.Email)
                Client.HiredDate = employee.DOC
                Client.BirthDate = employee.DOB

                Dim real_name As String = common.decodeXML(employee.EmployeeName, False)

                ' Warnings are appended untrimmed, so the grid text ends with a newline whenever
                ' any warning was added.
                If warning_message <> "" Then
                    real_name &= vbNewLine & warning_message
                End If
                qbData.Add("XML", common.generateQBXML(Client, "EmployeeAdd"))
                qbData.Add("JSON", employee.json)
                qbData.Add("Name", common.decodeXML(employee.EmployeeName, False))
                qbData.Add("RecordNumber", employee.EmployeeID)

                ' The grid row and the log prefix the ID with "EMP", while RecordNumber in qbData
                ' keeps the bare ID.
                AccountingLinkMain.dgv_view_data.Rows.Add("Employee", real_name, True, False, "EMP" & employee.EmployeeID, qbData, "C", Client)
                common.writeLogToTalreVo(common.decodeXML(employee.EmployeeName, False) & " - EMP" & employee.EmployeeID, "Employee", "Downloaded", AppLogEnum.Success_Result, "")
                update_label(True, employee_count)
                Application.DoEvents()

            Next
        End If


    End Sub

End Class
