Imports Logic.NET.LogicCommDll
Imports Logic.NET.Shared
Imports Logic.NET.Global
Imports System.Windows.Forms

''' <summary>
''' Lets a supervisor take the GST print layout read at load time, save it for a chosen branch, and
''' make it the default for that branch's ticked bill series. Load checks the supervisor flag, fills
''' and may lock the branch combo, lists the branch's series through RefreshBillSeries and
''' GetSeries, and keeps the layout's name and category in fields. Each list item's Name holds a
''' type prefix and the series' Rpt_Code, which the save handler splits back out after the layout is
''' stored. VarForLoad and VarInProgress stop the combo event and the buttons from acting while load
''' or save is running.
''' </summary>
Public Class FrmGSTPrintingPatch
    ''' <summary>
    ''' Re-entry guard for saving, set and cleared in btnSavePrinting_Click; Close also checks it,
    ''' so the form cannot close mid-save.
    ''' </summary>
    Private VarInProgress As Boolean = False
    ''' <summary>
    ''' True only while the Load handler runs, so binding and preselecting the combo does not fire
    ''' extra refreshes; Load refreshes the list once itself.
    ''' </summary>
    Private VarForLoad As Boolean = False
    ''' <summary>
    ''' WithEvents so the saver's ShowMessage event reaches ClsSaveGSTPrinting_ShowMessage; a new
    ''' instance is assigned on every save.
    ''' </summary>
    Private WithEvents ClsSaveGSTPrinting As ClassSaveGSTPrinting
    ''' <summary>
    ''' Name and category of the layout found at load; both stay empty when none is found, and save
    ''' then refuses to run.
    ''' </summary>
    Private VarPrintingName As String = ""
    Private VarPrintingCategory As String = ""
    Private Sub frmGSTPatch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            VarForLoad = True
            ' Connections open first, as GetAllBranches and the series queries below use the
            ' shared database.
            LOGIC.NET.Shared.SharedMethods.OpenConnections()
            If SharedMethods.ClsLOGICGlobal.IsSupervisorUser = False Then
                MessageBox.Show("Supervisor LogIn Required To Run This Patch.", "Invalid LogIn", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
                Exit Sub
            End If

            ' Save stays disabled unless a layout row is found further down.
            btnSavePrinting.Enabled = False

            Me.Text = "LOGIC GST Patch [" & SharedMethods.ClsLOGICGlobal.PropClsCompanyDetails.CompanyName & "]"

            GetAllBranches()

            ' A locked combo already holds the logged-in branch from GetAllBranches; an open one
            ' is set to it here before the first refresh.
            If cmbBranchSelection.Items.Count > 0 Then
                If cmbBranchSelection.Enabled = False Then
                    RefreshBillSeries(cmbBranchSelection.SelectedValue)
                Else
                    cmbBranchSelection.SelectedValue = SharedMethods.ClsLOGICGlobal.Cod_BranchCode
                    RefreshBillSeries(cmbBranchSelection.SelectedValue)
                End If
            End If

            ' Only the first print_Cfg row is used; its Rpt_Code goes into the text box Tag, and
            ' its name and category into the fields checked by save.
            If GetGSTPatchFile() = True Then
                Dim dtPrint As DataTable = GetMasterTableTable("print_Cfg")
                If dtPrint IsNot Nothing AndAlso dtPrint.Rows.Count > 0 Then
                    lblHeader.Text = "GST Printing : [" & dtPrint.Rows(0)("Rpt_Name") & "]"
                    txtPrintingName.Text = dtPrint.Rows(0)("Rpt_Name")
                    txtPrintingName.Tag = dtPrint.Rows(0)("Rpt_Code")
                    btnSavePrinting.Enabled = True

                    VarPrintingName = dtPrint.Rows(0)("Rpt_Name")
                    VarPrintingCategory = dtPrint.Rows(0)("Rpt_Category")
                End If
            End If
        Catch ex As Exception
            SharedMethods.DisplayError(ex)
        Finally
            ' Cleared in Finally so even a failed load leaves the combo event working.
            VarForLoad = False
        End Try
    End Sub
    ''' <summary>
    ''' Rebinds the combo from Branch_Mst and decides whether the user may pick a branch; each call
    ''' replaces the earlier list.
    ''' </summary>
    Private Sub GetAllBranches()
        cmbBranchSelection.DataSource = Nothing
        cmbBranchSelection.Items.Clear()
        Dim dtMain As DataTable = SharedMethods.DbLogicDb.ExecuteQuery("SELECT Branch_Code,Branch_Name FROM Branch_Mst WHERE Branch_Code > 0 ORDER BY Branch_Name ")

        ' With no branch coded above zero, all rows are listed and the combo is locked to the
        ' logged-in branch.
        If dtMain.Rows.Count = 0 Then
            dtMain = SharedMethods.DbLogicDb.ExecuteQuery("SELECT Branch_Code,Branch_Name FROM Branch_Mst   ORDER BY Branch_Name ")
            cmbBranchSelection.DataSource = dtMain
            cmbBranchSelection.DisplayMember = "Branch_Name"
            cmbBranchSelection.ValueMember = "Branch_Code"
            cmbBranchSelection.SelectedValue = SharedMethods.ClsLOGICGlobal.Cod_BranchCode
            cmbBranchSelection.Enabled = False
        Else
            dtMain = SharedMethods.DbLogicDb.ExecuteQuery("SELECT Branch_Code,Branch_Name FROM Branch_Mst ORDER BY Branch_Name ")
            cmbBranchSelection.DataSource = dtMain
            cmbBranchSelection.DisplayMember = "Branch_Name"
            cmbBranchSelection.ValueMember = "Branch_Code"
            ' A CURR_BRNCH row in Rpt_Cfg also locks the combo to the logged-in branch, even
            ' though every branch is listed.
            Dim dtCheck As DataTable = SharedMethods.DbLogicDb.ExecuteQuery("SELECT Rpt_Name,Rpt_Code,General_1,Number FROM Rpt_Cfg WHERE Rpt_Name='CURR_BRNCH' and Rpt_Category='CURR_BRNCH'")
            If dtCheck.Rows.Count > 0 Then
                cmbBranchSelection.DataSource = dtMain
                cmbBranchSelection.SelectedValue = SharedMethods.ClsLOGICGlobal.Cod_BranchCode
                cmbBranchSelection.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the checklist for one branch in a fixed order: sale, sale return, challan, challan
    ''' return. Nothing is ticked by default.
    ''' </summary>
    Private Sub RefreshBillSeries(ByVal paraBranchCode As Integer)
        lstConfigurations.Items.Clear()
        Dim dtSaleSeries As DataTable = GetSeries(paraBranchCode, False, "SL")
        If dtSaleSeries.Rows.Count > 0 Then
            For Each rowSale As DataRow In dtSaleSeries.Rows
                ' Apostrophes are doubled so a series name containing one still forms a valid
                ' literal. A series is listed only when exactly one matching Rpt_Cfg row exists;
                ' none or several skip it.
                Dim dtDefault As DataTable = SharedMethods.DbLogicDb.ExecuteQuery("select Rpt_Code from rpt_cfg where rpt_Name='" & rowSale("series").ToString().Replace("'", "''") & "' and Rpt_Category ='SALE' and Branch_Code=" & paraBranchCode & "")
                If dtDefault.Rows.Count = 1 Then
                    Dim newItem As New ListViewItem()
                    With lstConfigurations
                        ' Name has the form prefix-Rpt_Code, e.g. Rpt_Code 42 gives "SL-42"; the
                        ' save handler reads the number after the dash.
                        newItem.Name = "SL-" & dtDefault.Rows(0)("Rpt_Code")
                        newItem.Text = "SALE BILL"
                        newItem.SubItems.Add(rowSale("series"))
                    End With
                    lstConfigurations.Items.Add(newItem)
                End If
            Next
        End If

        ' Same lookup for sale return series, tagged "SR-".
        Dim dtSaleReturn As DataTable = GetSeries(paraBranchCode, False, "SR")
        If dtSaleReturn.Rows.Count > 0 Then
            For Each rowSale As DataRow In dtSaleReturn.Rows
                Dim dtDefault As DataTable = SharedMethods.DbLogicDb.ExecuteQuery("select Rpt_Code from rpt_cfg where rpt_Name='" & rowSale("series").ToString().Replace("'", "''") & "' and Rpt_Category ='SALE' and Branch_Code=" & paraBranchCode & "")
                If dtDefault.Rows.Count = 1 Then
                    Dim newItem As New ListViewItem()
                    With lstConfigurations
                        newItem.Name = "SR-" & dtDefault.Rows(0)("Rpt_Code")
                        newItem.Text = "SALE RETURN"
                        newItem.SubItems.Add(rowSale("series"))
                    End With
                    lstConfigurations.Items.Add(newItem)
                End If
            Next
        End If


        ' Challan series are type CH with Show_In_Chal_SR off.
        Dim dtSaleChallan As DataTable = GetSeries(paraBranchCode, False, "CH")
        If dtSaleChallan.Rows.Count > 0 Then
            For Each rowSale As DataRow In dtSaleChallan.Rows
                Dim dtDefault As DataTable = SharedMethods.DbLogicDb.ExecuteQuery("select Rpt_Code from rpt_cfg where rpt_Name='" & rowSale("series").ToString().Replace("'", "''") & "' and Rpt_Category ='SALE' and Branch_Code=" & paraBranchCode & "")
                If dtDefault.Rows.Count = 1 Then
                    Dim newItem As New ListViewItem()
                    With lstConfigurations
                        newItem.Name = "CH-" & dtDefault.Rows(0)("Rpt_Code")
                        newItem.Text = "SALE CHALLAN"
                        newItem.SubItems.Add(rowSale("series"))
                    End With
                    lstConfigurations.Items.Add(newItem)
                End If
            Next
        End If


        ' Challan returns share type CH; passing True selects the rows with Show_In_Chal_SR on, so
        ' the two challan lists never overlap.
        Dim dtSaleChallanReturn As DataTable = GetSeries(paraBranchCode, False, "CH", True)
        If dtSaleChallanReturn.Rows.Count > 0 Then
            For Each rowSale As DataRow In dtSaleChallanReturn.Rows
                Dim dtDefault As DataTable = SharedMethods.DbLogicDb.ExecuteQuery("select Rpt_Code from rpt_cfg where rpt_Name='" & rowSale("series").ToString().Replace("'", "''") & "' and Rpt_Category ='SALE' and Branch_Code=" & paraBranchCode & "")
                If dtDefault.Rows.Count = 1 Then
                    Dim newItem As New ListViewItem()
                    With lstConfigurations
                        newItem.Name = "CHR-" & dtDefault.Rows(0)("Rpt_Code")
                        newItem.Text = "SALE CHALLAN RETURN"
                        newItem.SubItems.Add(rowSale("series"))
                    End With
                    lstConfigurations.Items.Add(newItem)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds and runs the series query for one branch in the current financial year, in the
    ''' dialect of the connected database.
    ''' </summary>
    Private Function GetSeries(ByVal paraBranchCode As Integer, ByVal ParaOutletWise As Boolean, ByVal paraType As String, Optional ByVal paraChallanReturn As Boolean = False) As DataTable
        Dim VarSQLText As String = ""
        Dim VarAccessText As String = ""
        ' SQL Server uses + and cast with 1/0 flags; the other branch uses & and cstr with
        ' True/False for the same filters.
        If SharedMethods.ClsLOGICGlobal.PropLogicDB.IsSqlDatabase Then
            VarSQLText = " SELECT series + '-' + cast(bsfy.number as VarChar) as SerNum,bill_ser.series_code,series FROM bill_ser,bill_ser_fin_year    bsfy " & _
                                 "WHERE bill_ser.series_code=bsfy.series_code and bsfy.finyear='" & SharedMethods.ClsLOGICGlobal.Financial_Year & "' and visible = 1 and type IN ('" & paraType & "') " & _
                                 "AND Branch_Code=" & paraBranchCode & ""

            ' Every query filters on Show_In_Chal_SR, e.g. paraType "CH" with the flag False adds
            ' Show_In_Chal_SR = 0.
            If paraChallanReturn = True Then
                VarSQLText = VarSQLText & " AND bill_ser.Show_In_Chal_SR = 1"
            Else
                VarSQLText = VarSQLText & " AND bill_ser.Show_In_Chal_SR = 0"
            End If
        Else
            VarSQLText = " SELECT series & '-' & cstr(bsfy.number) as SerNum,bill_ser.series_code,series FROM bill_ser,bill_ser_fin_year bsfy " & _
                                  "WHERE    bill_ser.series_code=bsfy.series_code and bsfy.finyear='" & SharedMethods.ClsLOGICGlobal.Financial_Year & "' and visible = True and type IN ('" & paraType & "') " & _
                                  "AND Branch_Code=" & paraBranchCode & ""

            If paraChallanReturn = True Then
                VarSQLText = VarSQLText & " AND bill_ser.Show_In_Chal_SR = True"
            Else
                VarSQLText = VarSQLText & " AND bill_ser.Show_In_Chal_SR = False"
            End If
        End If

        ' Every call in this form passes False, so the outlet filter is never added here.
        If ParaOutletWise Then
            VarSQLText = VarSQLText & " AND store_code = " & SharedMethods.ClsLOGICGlobal.Cod_OutletCode & ""
        End If
        ' Adds a condition on Bill_Ser.Stock_Trans built by the database's Parse helper for the
        ' value False.
        VarSQLText = VarSQLText & " and " & SharedMethods.ClsLOGICGlobal.PropLogicDB.Parse.ToBoolean("Bill_Ser.Stock_Trans", False) & ""

        ' When the user's Sale_Invoice access rights return a list of series codes, only those
        ' series can appear.
        VarAccessText = SharedMethods.ClsGlobalBaseShared.ClsAccessRights.GetAccessSQL(ClassAccessRights.Access_Rights.Sale_Invoice)
        If VarAccessText IsNot Nothing Then
            If VarAccessText.Trim.Length > 0 Then
                VarSQLText = VarSQLText & " and bill_ser.series_code in (" & VarAccessText & ")"
            End If
        End If

        ' Rows come back in the series' order_ value, which sets the list order within each type.
        VarSQLText = VarSQLText & " order by order_"
        Return SharedMethods.ClsLOGICGlobal.PropLogicDB.ExecuteQuery(VarSQLText)
    End Function
    ''' <summary>
    ''' Saves the layout for the selected branch, then links the ticked series to the saved record.
    ''' </summary>
    Private Sub btnSavePrinting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSavePrinting.Click
        Dim VarPrintName As String = ""
        Dim varglobal As New ClassLOGICGlobal
        Dim varGlobalBase As ClassGlobalBase
        Dim VarSavedId As Integer = 0
        Try
            ' A second click while a save runs is ignored; Finally always clears the flag,
            ' including on the early exit below.
            If VarInProgress Then Exit Sub
            VarInProgress = True

            ' Both values come only from the load step, so a form with no layout found cannot
            ' save.
            If VarPrintingName.Trim = "" OrElse VarPrintingCategory.Trim = "" Then
                MessageBox.Show("No Printing Found For Import...", "Invalid", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' A separate global context is connected using the branch chosen in the combo, and the
            ' saver is built on it.
            varglobal.DataPath("", "")
            varglobal.ConnectToCompany(varglobal.Cod_Code, varglobal.Financial_Year, cmbBranchSelection.SelectedValue)
            varGlobalBase = New ClassGlobalBase(varglobal)

            ClsSaveGSTPrinting = New ClassSaveGSTPrinting(varGlobalBase)
            ' The returned id is used as the new default; only a value above zero leads on to
            ' linking series.
            VarSavedId = ClsSaveGSTPrinting.SaveGSTPrinting(txtPrintingName.Text)

            ' Series defaults are linked only for the SALE-PRIN category; any other category is
            ' saved with no confirmation message.
            If VarPrintingCategory.Trim.ToUpper = "SALE-PRIN" Then
                If VarSavedId > 0 Then
                    If lstConfigurations.Items.Count > 0 Then
                        For countno As Integer = 0 To lstConfigurations.Items.Count - 1
                            If lstConfigurations.Items(countno).Checked = True Then
                                Dim VarDesc As String = ""
                                Dim VarRptCode As Integer = 0
                                VarDesc = lstConfigurations.Items(countno).Name
                                ' "CHR-17" splits to "17", giving 17; Val returns 0 for a
                                ' non-numeric part, and that item is skipped.
                                VarRptCode = Val(VarDesc.Split("-")(1))
                                If VarRptCode > 0 Then ClsSaveGSTPrinting.UpdateDefaultBillSeries(VarRptCode, VarSavedId)
                            End If
                        Next
                    End If
                    MessageBox.Show("Printing Settings Saved.", "Done", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            SharedMethods.DisplayError(ex)
        Finally
            Me.Cursor = Cursors.Default
            VarInProgress = False
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the series list when the user picks a branch, except during load.
    ''' </summary>
    Private Sub cmbBranchSelection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBranchSelection.SelectedIndexChanged
        Try
            If VarForLoad Then Exit Sub
            If cmbBranchSelection.Items.Count > 0 Then RefreshBillSeries(cmbBranchSelection.SelectedValue)
        Catch ex As Exception
            SharedMethods.DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the saver's messages as error dialogs while the save is running.
    ''' </summary>
    Private Sub ClsSaveGSTPrinting_ShowMessage(ByVal paraMsg As String) Handles ClsSaveGSTPrinting.ShowMessage
        MessageBox.Show(paraMsg, "Message", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    ''' <summary>
    ''' Closing is blocked while a save is in progress.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        If VarInProgress Then Exit Sub
        Me.Close()
    End Sub
End Class
