Imports Logic.GSTPrintingPatch
Imports Logic.NET.Shared

''' <summary>Jobs 5 to 8 of Logic.GSTPrintingPatch.exe on the stand-in host, and their rules.</summary>
Public Class PatchFormTests

    Private Shared Function ListItems(ByVal paraForm As Form) As String()
        ' Each row is written as key, text and first subitem. In "SL-1 SALE BILL SB", SL-1 is the
        ' key that Items("SL-1") looks up.
        Return Find(Of ListView)(paraForm, "lstConfigurations").Items.Cast(Of ListViewItem).Select(Function(i) i.Name & " " & i.Text & " " & i.SubItems(1).Text).ToArray()
    End Function

    <Fact>
    Public Sub OpensForSupervisorWithBranchSeriesAndLayout()
        UseHost()
        Dim VarForm As FrmGSTPrintingPatch = ShowForm()
        Assert.Equal("LOGIC GST Patch [SAMPLE TRADERS]", VarForm.Text)
        Dim VarCombo As ComboBox = Find(Of ComboBox)(VarForm, "cmbBranchSelection")
        Assert.True(VarCombo.Enabled)
        Assert.Equal(2, VarCombo.Items.Count)
        ' For a supervisor, both branches are listed and the logged-in branch 1 is preselected.
        Assert.Equal(1, VarCombo.SelectedValue)
        Assert.Equal({"SL-1 SALE BILL SB", "SR-2 SALE RETURN SRB", "CH-3 SALE CHALLAN DC", "CHR-4 SALE CHALLAN RETURN DCR"}, ListItems(VarForm))
        Assert.Equal("GST Printing : [GST SALE BILL]", Find(Of Label)(VarForm, "lblHeader").Text)
        Assert.Equal("GST SALE BILL", Find(Of TextBox)(VarForm, "txtPrintingName").Text)
        Assert.True(Find(Of Button)(VarForm, "btnSavePrinting").Enabled)
        Assert.Empty(Captions)
        VarForm.Close()
    End Sub

    <Fact>
    Public Sub BranchChangeRebuildsSeries()
        UseHost()
        Dim VarForm As FrmGSTPrintingPatch = ShowForm()
        ' Setting SelectedValue rebuilds the series list for branch 2, which holds only series 7
        ' and 8.
        Find(Of ComboBox)(VarForm, "cmbBranchSelection").SelectedValue = 2
        Assert.Equal({"SL-7 SALE BILL CSB", "SR-8 SALE RETURN CSR"}, ListItems(VarForm))
        VarForm.Close()
    End Sub

    <Fact>
    Public Sub SaveCopiesLayoutAndMakesItDefaultOfTickedSeries()
        Dim VarDb As String = UseHost()
        Dim VarForm As FrmGSTPrintingPatch = ShowForm()
        Dim VarList As ListView = Find(Of ListView)(VarForm, "lstConfigurations")
        VarList.Items("SL-1").Checked = True
        VarList.Items("CH-3").Checked = True
        Find(Of Button)(VarForm, "btnSavePrinting").PerformClick()
        Assert.Equal({"Done"}, Captions)
        ' The sample's report codes stop at 9, so "> 9" isolates the copied layout, which takes
        ' code 10.
        Assert.Equal({"10|GST SALE BILL|SALE-PRIN|A4|1|72"}, Rows(VarDb, "SELECT Rpt_Code, Rpt_Name, Rpt_Category, General_1, Number, Page_Length FROM Rpt_Cfg WHERE Rpt_Code > 9"))
        ' Rows are ordered by COLUMN_CODE, which is why Rpt_Columns_Code does not ascend.
        Assert.Equal({"1|ITEM_NAME|30", "4|HSN_CODE|8", "2|QTY|6", "5|CGST_AMT|10", "6|SGST_AMT|10", "7|IGST_AMT|10"}, Rows(VarDb, "SELECT Rpt_Columns_Code, DEFA_NAME, Col_Width FROM RptRequiredColumns WHERE Rpt_Code = 10 ORDER BY COLUMN_CODE"))
        ' The layout's head/foot codes 21 to 23 are stored under the local codes 1 to 3.
        Assert.Equal({"1|10|0", "2|10|0", "3|15|0"}, Rows(VarDb, "SELECT Field_Code, Field_Len, Field_Dec FROM RptHeadfootcols WHERE Rpt_Code = 10 ORDER BY Field_Code"))
        ' Each tax registration gets one foot row. Registration 2 has a blank Tax1_As and IGST as
        ' Tax3_As.
        Assert.Equal({"1|DISCOUNT|SP DISCOUNT|FREE SCHEME|SCHEME|CGST|SGST", "2|DISCOUNT|SP DISCOUNT|FREE SCHEME|SCHEME||IGST"}, Rows(VarDb, "SELECT TaxRegCode, Commission_As, RDF_As, Scheme_Unit_As, Scheme_Rs_As, Tax1_As, Tax3_As FROM Foot_Total_Details WHERE Series_Code = 10 ORDER BY TaxRegCode"))
        ' The ticked series 1 and 3 now default to 10, and series 1's list gains 10 after 9. The
        ' unticked series 2 keeps 9.
        Assert.Equal({"1|10|9,10", "2|9| ", "3|10| "}, Rows(VarDb, "SELECT Rpt_Code, Default_Print_Type, Default_Printing_List FROM ser_defaults ORDER BY Rpt_Code"))
        VarForm.Close()
    End Sub

    <Fact>
    Public Sub CloseButtonClosesForm()
        UseHost()
        Dim VarForm As FrmGSTPrintingPatch = ShowForm()
        Find(Of Button)(VarForm, "btnClose").PerformClick()
        Assert.True(VarForm.IsDisposed)
    End Sub

    <Fact>
    Public Sub NonSupervisorIsRefused()
        ' A later line wins, so this overrides the sample's supervisor setting. The form then
        ' shows "Invalid LogIn" and is disposed before ShowForm returns.
        UseHost("Supervisor=0")
        Dim VarForm As FrmGSTPrintingPatch = ShowForm()
        Assert.Equal({"Invalid LogIn"}, Captions)
        Assert.True(VarForm.IsDisposed)
    End Sub

    <Fact>
    Public Sub NoLayoutFileLeavesSaveDisabled()
        UseHost()
        ' Deleting the layout after UseHost makes GetGSTPatchFile find no file.
        File.Delete(Path.Combine(BinDir, "GST_PrintConfig.xml"))
        Dim VarForm As FrmGSTPrintingPatch = ShowForm()
        Assert.False(Find(Of Button)(VarForm, "btnSavePrinting").Enabled)
        VarForm.Close()
    End Sub

    <Fact>
    Public Sub CurrBrnchRowLocksComboToLoggedInBranch()
        Dim VarDb As String = UseHost("BranchCode=2")
        ' A CURR_BRNCH row for branch 2 locks the combo to the logged-in branch.
        Rows(VarDb, "INSERT INTO Rpt_Cfg (Rpt_Name, Rpt_Category, Branch_Code) VALUES ('CURR_BRNCH', 'CURR_BRNCH', 2)")
        Dim VarForm As FrmGSTPrintingPatch = ShowForm()
        Dim VarCombo As ComboBox = Find(Of ComboBox)(VarForm, "cmbBranchSelection")
        Assert.False(VarCombo.Enabled)
        Assert.Equal(2, VarCombo.SelectedValue)
        Assert.Equal({"SL-7 SALE BILL CSB", "SR-8 SALE RETURN CSR"}, ListItems(VarForm))
        VarForm.Close()
    End Sub

    <Fact>
    Public Sub AccessRightsFilterSeries()
        ' The access list "1,3" keeps only series 1 and 3.
        UseHost("SaleInvoiceSeries=1,3")
        Dim VarForm As FrmGSTPrintingPatch = ShowForm()
        Assert.Equal({"SL-1 SALE BILL SB", "CH-3 SALE CHALLAN DC"}, ListItems(VarForm))
        VarForm.Close()
    End Sub

    Private Shared Function NewSaver() As ClassSaveGSTPrinting
        ' Connections must be open before the saver is built, because it takes the shared global
        ' objects.
        SharedMethods.OpenConnections()
        Assert.True(GetGSTPatchFile())
        Return New ClassSaveGSTPrinting(SharedMethods.ClsGlobalBaseShared)
    End Function

    <Fact>
    Public Sub ExistingNameReturnsItsCodeAndCopiesNothing()
        Dim VarDb As String = UseHost()
        ' An existing name returns its code 9. Zero counts show that nothing was copied.
        Assert.Equal(9, NewSaver().SaveGSTPrinting("STANDARD BILL"))
        Assert.Equal({"9|0|0"}, Rows(VarDb, "SELECT MAX(Rpt_Code), (SELECT COUNT(*) FROM RptRequiredColumns), (SELECT COUNT(*) FROM Foot_Total_Details) FROM Rpt_Cfg"))
    End Sub

    <Fact>
    Public Sub UnmatchedColumnRollsBackTheCopy()
        Dim VarDb As String = UseHost()
        ' Without a QTY column to match, the save throws, and the rollback leaves MAX 9 and no
        ' required columns.
        Rows(VarDb, "DELETE FROM RptColumns WHERE DEFA_NAME = 'QTY'")
        Dim VarError As Exception = Assert.Throws(Of System.ComponentModel.WarningException)(Sub() NewSaver().SaveGSTPrinting("GST SALE BILL"))
        Assert.Equal("RptColumns Not Updated, Please Run Data Patches First..", VarError.Message)
        Assert.Equal({"9|0"}, Rows(VarDb, "SELECT MAX(Rpt_Code), (SELECT COUNT(*) FROM RptRequiredColumns) FROM Rpt_Cfg"))
    End Sub
End Class
