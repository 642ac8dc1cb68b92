Imports System.IO
Imports System.Xml.Linq

Partial Public Class ProgramTests
    <Fact>
    Public Sub Job11_QuickBooksItemsAreAddedAndChosenPerTaxCode()
        TheProgram.Start()
        ' A company file of an older, non-US QuickBooks, chosen on the Setup tab.
        Dim auCompany As String = Path.Combine(Path.GetTempPath(), "au-company-" & Guid.NewGuid().ToString("N") & ".qbw")
        Dim file As XElement = Company()
        ' Removes every supported version of 8 or above, so the host reports only older versions.
        file.Element("HostRet").Elements("SupportedQBXMLVersion").Where(Function(v) CDec(v.Value) >= 8).Remove()
        file.Element("HostRet").Element("Country").Value = "AU"
        ' Adds three active sales tax codes; one item is later chosen per code.
        For Each code In {"GST", "FRE", "INP"}
            file.Element("SalesTaxCode").Add(New XElement("SalesTaxCodeRet", New XElement("ListID", "AU-" & code), New XElement("EditSequence", "1"), New XElement("Name", code), New XElement("IsActive", "true")))
        Next
        file.Save(auCompany)
        ' OnDialog answers the file dialog opened by Button11 with this path; it is cleared
        ' afterwards so later dialogs are not answered the same way.
        TheProgram.OnDialog = ChoosingFile(auCompany)
        TheProgram.Run(Sub() Press(Window.Button11))
        TheProgram.OnDialog = Nothing
        Assert.Equal(auCompany, TheProgram.Run(Function() Window.txt_location_of_data_file.Text))
        TheProgram.Run(Sub()
                           Press(Window.btn_save_settings)
                           ' Settings are saved before the restart, so the new start reads this
                           ' data file and reports country mode "AU", which also brings up the
                           ' items form.
                           Restart()
                       End Sub)
        Assert.Equal("AU", TheProgram.Run(Function() Window.QBHostInfo.CountryMode))
        Assert.True(TheProgram.Run(Function() Forms.QBitems.Visible))
        ' Add the items to QuickBooks (the program then asks for a restart), then choose them per
        ' tax code.
        TheProgram.Run(Sub()
                           Forms.QBitems.btn_aus_addItems.PerformClick()
                           Press(Window.btn_qb_items)
                       End Sub)
        ' Item names are read straight from the saved company file, so the check proves the items
        ' were written into it.
        Dim items = XElement.Load(auCompany).Descendants("ItemServiceRet").Select(Function(i) i.Element("Name").Value).ToList()
        Assert.Contains("talreVo Sales GST", items)
        ' Each sales selection control is named after its code, e.g. "salesItemSelection_GST", and
        ' the same name is the settings key checked below.
        Assert.Equal("talreVo Sales GST", TheProgram.Run(Function() CStr(Forms.QBitems.fp_sales.Controls("salesItemSelection_GST").Text)))
        TheProgram.Run(Sub()
                           Forms.QBitems.cb_default_notax_sales.SelectedItem = "talreVo Sales FRE"
                           Forms.QBitems.cb_default_notax_purchase.SelectedItem = "talreVo Purchase FRE"
                           ' Button1 saves the choices and hides the form, as the next two checks
                           ' expect.
                           Forms.QBitems.Button1.PerformClick()
                       End Sub)
        Assert.False(TheProgram.Run(Function() Forms.QBitems.Visible))
        Assert.Contains("salesItemSelection_GST = talreVo Sales GST", Settings())
        ' A tax code written in lower case finds the same item.
        Assert.Equal("talreVo Sales GST", TheProgram.Run(Function() CStr(Program.getQBItem("gst", "sales", 10.0, True))))
        TheProgram.Run(Sub()
                           ' Clearing the data file location and restarting returns country mode
                           ' to "US", so later tests do not run in AU mode.
                           Window.txt_location_of_data_file.Text = ""
                           Press(Window.btn_save_settings)
                           Restart()
                       End Sub)
        Assert.Equal("US", TheProgram.Run(Function() Window.QBHostInfo.CountryMode))
    End Sub
End Class
