Imports Logic.NET.LogicCommDll
Imports Logic.NET.Shared
Imports Logic.NET.Global
Imports LogicADONET

Public Class ClassSaveGSTPrinting
    Public Event ShowMessage(ByVal paraMsg As String)
    ''' <summary>
    ''' Gives access to ClsLogicGlobal.PropLogicDB, the database object that every query, insert
    ''' and transaction in both methods goes through.
    ''' </summary>
    Private ClsGlobalBase As ClassGlobalBase

    ''' <summary>
    ''' Keeps the caller's reference, so both methods share the caller's database object and its
    ''' open transaction state.
    ''' </summary>
    Public Sub New(ByVal ParaClsGlobalBase As ClassGlobalBase)
        'External Class Reference Transfer To Local Var
        ClsGlobalBase = ParaClsGlobalBase
    End Sub

    'Insert Print Layout Details
    Public Function SaveGSTPrinting(ByVal paraNewRptName As String) As Integer

        Dim TmpReqColumn As System.Data.DataColumn
        Dim OldDT_PrintCfg As New DataTable
        Dim OldDT_Required As New System.Data.DataTable
        Dim OldDT_HeadFootCols As New System.Data.DataTable

        Dim TmpColumn As System.Data.DataColumn
        Dim drs_Required As DataRow()
        Dim drs_HeadFootCols As DataRow()
        Dim IntNewRptCode As Integer = 0
        Dim DT_ReqColumns As DataTable
        Dim DR_ReqColumns As DataRow

        Dim DT_HeadFootCol As DataTable
        Dim DR_HeadFootCol As DataRow
        Dim TmpSQLText As String
        Dim TmpFieldCode As Integer

        ' Holds the result of Val, which returns a Double, so the remapped column code is kept
        ' as a Double before being written.
        Dim DblRptColumnsCode As Double

        Dim Dt_FootTotal As DataTable
        Dim DR_FootTotal As DataRow
        ' Is set only once a transaction has begun, so the Catch rolls back only work this
        ' call started and not a lookup that failed before it.
        Dim BeginTransStatus As Boolean = False

        Try

            ' The source layout is always Rows(0) of the first table; the other two tables are
            ' filtered below by that row's Rpt_Code.
            OldDT_PrintCfg = GetMasterTableTable("Print_Cfg")
            OldDT_Required = GetMasterTableTable("RptRequiredColumns")
            OldDT_HeadFootCols = GetMasterTableTable("RptHeadfootcols")

            ' With no source layout row, nothing is written and the function returns 0.
            If OldDT_PrintCfg IsNot Nothing AndAlso OldDT_PrintCfg.Rows.Count > 0 Then
                With ClsGlobalBase.ClsLogicGlobal.PropLogicDB
                    ' Looks for a layout with the same category and the new name, doubling any
                    ' quote in the name. If one exists, say with code 42, nothing is copied
                    ' and 42 is returned, so calling twice with one name never makes a second
                    ' copy. Val of an empty result gives 0, which means not found.
                    IntNewRptCode = Val(.ExecuteScaler("SELECT Rpt_Code FROM Rpt_Cfg WHERE Rpt_Category = '" & CStr(OldDT_PrintCfg.Rows(0)("Rpt_Category") & "").Trim & "' AND Rpt_Name = '" & paraNewRptName.Trim.Replace("'", "''") & "'") & "")
                    If IntNewRptCode <= 0 Then
                        ' The transaction starts only after the existence check, so the path
                        ' that finds an existing layout opens no transaction.
                        .BeginTransaction()
                        BeginTransStatus = True
                        .InsertRecord("Rpt_Cfg")
                        ' Copies every column of the source row except Rpt_Code and replaces
                        ' Rpt_Name with the new name.
                        For Each TmpColumn In OldDT_PrintCfg.Columns
                            If Not TmpColumn.ColumnName.Trim.ToUpper = "Rpt_Code".ToUpper Then
                                If TmpColumn.ColumnName.Trim.ToUpper = "Rpt_Name".ToUpper Then
                                    .SetFieldValue(TmpColumn.ColumnName, paraNewRptName)
                                Else
                                    .SetFieldValue(TmpColumn.ColumnName, OldDT_PrintCfg.Rows(0)(TmpColumn.ColumnName))
                                End If
                            End If
                        Next
                        ' IntNewRptCode is 0 or less before this call; the child rows below are
                        ' copied only if it is positive afterwards.
                        .Update(IntNewRptCode)


                        ' The head and foot column copy is also inside this test, so it is
                        ' skipped when the source has no required columns in the loaded table.
                        If IntNewRptCode > 0 AndAlso OldDT_Required IsNot Nothing AndAlso OldDT_Required.Rows.Count > 0 Then

                            ' The filter keeps only the rows that belong to the source layout.
                            drs_Required = OldDT_Required.Select(" Rpt_Code = " & OldDT_PrintCfg.Rows(0)("Rpt_Code") & "")
                            If drs_Required IsNot Nothing AndAlso drs_Required.Count > 0 Then
                                ' CopyToDataTable gives a table whose rows and columns can be
                                ' walked by name while records are inserted.
                                DT_ReqColumns = drs_Required.CopyToDataTable()
                                If DT_ReqColumns IsNot Nothing AndAlso DT_ReqColumns.Rows.Count > 0 Then
                                    For Each DR_ReqColumns In DT_ReqColumns.Rows
                                        .InsertRecord("RptRequiredColumns")
                                        For Each TmpReqColumn In DT_ReqColumns.Columns
                                            ' COLUMN_CODE is never copied. Rpt_Code points to
                                            ' the new layout, and Rpt_Columns_Code is looked up
                                            ' again by DEFA_NAME in the SALE category. All other
                                            ' columns are copied as they are.
                                            If Not TmpReqColumn.ColumnName.Trim.ToUpper = "COLUMN_CODE".ToUpper Then
                                                If TmpReqColumn.ColumnName.Trim.ToUpper = "Rpt_Code".ToUpper Then
                                                    .SetFieldValue(TmpReqColumn.ColumnName, IntNewRptCode)
                                                ElseIf TmpReqColumn.ColumnName.Trim.ToUpper = "Rpt_Columns_Code".ToUpper Then
                                                    DblRptColumnsCode = Val(.ExecuteScaler("Select Rpt_Columns_Code From RptColumns  WHERE Rpt_Category ='SALE' AND DEFA_NAME = '" & CStr(DR_ReqColumns("DEFA_NAME") & "").Replace("'", "''") & "'") & "")
                                                    If DblRptColumnsCode > 0 Then
                                                        .SetFieldValue(TmpReqColumn.ColumnName, DblRptColumnsCode)
                                                    Else
                                                        ' One unmatched DEFA_NAME aborts the whole copy, and
                                                        ' the Catch rolls back the new Rpt_Cfg row together
                                                        ' with it.
                                                        Throw New System.ComponentModel.WarningException("RptColumns Not Updated, Please Run Data Patches First..")
                                                    End If
                                                Else
                                                    .SetFieldValue(TmpReqColumn.ColumnName, DR_ReqColumns(TmpReqColumn.ColumnName))
                                                End If
                                            End If
                                        Next
                                        .Update()
                                    Next
                                End If
                            End If

                            'inserting heading footer columns 
                            drs_HeadFootCols = OldDT_HeadFootCols.Select(" Rpt_Code = " & OldDT_PrintCfg.Rows(0)("Rpt_Code") & "")
                            ' Each head and foot column is matched in RptHFColumns by category
                            ' and Field_Name. Rows with no match are skipped without an error,
                            ' unlike required columns.
                            If drs_HeadFootCols IsNot Nothing AndAlso drs_HeadFootCols.Length > 0 Then
                                DT_HeadFootCol = drs_HeadFootCols.CopyToDataTable()
                                For Each DR_HeadFootCol In DT_HeadFootCol.Rows
                                    TmpSQLText = "SELECT Field_Code FROM RptHFColumns  WHERE Rpt_Category ='" & CStr(DR_HeadFootCol("Rpt_Category") & "").Replace("'", "''") & "' AND Field_Name = '" & CStr(DR_HeadFootCol("Field_Name") & "").Replace("'", "''") & "'"
                                    TmpFieldCode = Val(.ExecuteScaler(TmpSQLText) & "")
                                    If TmpFieldCode > 0 Then
                                        ' The key is the looked-up field code plus the new
                                        ' layout code, so a row with that key is edited rather
                                        ' than added twice.
                                        .InsertOrEditRecord("RptHeadfootcols", "WHERE Field_Code = " & TmpFieldCode & " AND Rpt_Code = " & IntNewRptCode)
                                        .SetFieldValue("Field_Code", TmpFieldCode)
                                        .SetFieldValue("Rpt_Code", IntNewRptCode)
                                        .SetFieldValue("Field_Len", DR_HeadFootCol("Field_Len"))
                                        .SetFieldValue("Field_Dec", DR_HeadFootCol("Field_Dec"))
                                        .Update()
                                    End If
                                Next
                            End If
                        End If

                        ' Only tax regions with GST_Type above 0 get a footer-total row, taken
                        ' in code order.
                        Dt_FootTotal = .ExecuteQuery("SELECT Tax_Reg_Code, Tax_Reg_Name, GST_Type FROM Tax_Regions WHERE  GST_Type > 0 ORDER BY Tax_Reg_Code")
                        For Each DR_FootTotal In Dt_FootTotal.Rows
                            ' Regions that already have a row for this series are left
                            ' untouched.
                            If Val(.ExecuteScaler("SELECT TaxRegCode FROM Foot_Total_Details WHERE TaxRegCode = " & DR_FootTotal("Tax_Reg_Code") & " AND Series_Code = " & IntNewRptCode & "") & "") <= 0 Then
                                .InsertRecord("Foot_Total_Details")
                                .SetFieldValue("Series_Code", IntNewRptCode)
                                .SetFieldValue("TaxRegCode", DR_FootTotal("Tax_Reg_Code"))
                                .SetFieldValue("Commission_As", "DISCOUNT")
                                .SetFieldValue("RDF_As", "SP DISCOUNT")
                                ' The scheme-unit label depends on the running software
                                ' package: "lph" gets SCH/UNIT, every other package gets FREE
                                ' SCHEME.
                                If Not SharedMethods.ClsLOGICGlobal.Cod_SoftwarePackage.Trim.ToUpper = "lph".ToUpper Then
                                    .SetFieldValue("Scheme_Unit_As", "FREE SCHEME")
                                Else
                                    .SetFieldValue("Scheme_Unit_As", "SCH/UNIT")
                                End If
                                .SetFieldValue("Scheme_Rs_As", "SCHEME")
                                ' GST_Type 1 puts CGST in Tax1_As and SGST in Tax3_As, and 2
                                ' puts IGST in Tax3_As. Any other positive type gets only the
                                ' common labels set above.
                                Select Case DR_FootTotal("GST_Type")
                                    Case 1
                                        .SetFieldValue("Tax1_As", "CGST")
                                        .SetFieldValue("Tax3_As", "SGST")
                                    Case 2
                                        .SetFieldValue("Tax3_As", "IGST")
                                End Select
                                .Update()
                            End If
                        Next

                        ' The flag is cleared after the commit so that a later error cannot
                        ' try to roll back work already committed.
                        .CommitTransaction()
                        BeginTransStatus = False
                    End If
                End With
            End If

            ' Returns the new layout code, the code of the existing layout with this name, or
            ' 0 when there was no source row.
            Return IntNewRptCode
        Catch ex As Exception
            ' Rolls back inserts made under this transaction, then passes the error on to the
            ' caller.
            If BeginTransStatus = True Then
                ClsGlobalBase.ClsLogicGlobal.PropLogicDB.RollBackTransaction()
            End If
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Makes paraPrintCode the default print type of the series with code paraSourceConfigCode
    ''' and adds it to that series' printing list. If the series has no ser_defaults row yet,
    ''' one is created.
    ''' </summary>
    Public Function UpdateDefaultBillSeries(ByVal paraSourceConfigCode As Integer, ByVal paraPrintCode As Integer) As Boolean
        Dim DtTemp As System.Data.DataTable
        Dim TmpStr As String
        Dim BeginTransStatus As Boolean = False
        Try
            With ClsGlobalBase.ClsLogicGlobal.PropLogicDB
                .BeginTransaction()
                BeginTransStatus = True
                ' The row is read before the update so that the old printing list is still
                ' available for appending.
                DtTemp = .ExecuteQuery("SELECT * FROM ser_defaults Where Rpt_Code =" & paraSourceConfigCode)
                If DtTemp.Rows.Count > 0 Then
                    .ExecuteQuery("UPDATE ser_defaults SET Default_Print_Type = " & paraPrintCode & " Where Rpt_Code =" & paraSourceConfigCode)
                    ' The code is appended only to a non-blank list. For example, "3,5" with
                    ' print code 9 becomes "3,5,9". A code already in the list is appended
                    ' again, and a blank list stays blank.
                    If Not CStr(DtTemp.Rows(0)("Default_Printing_List") & "").Trim = "" Then
                        TmpStr = CStr(DtTemp.Rows(0)("Default_Printing_List") & "").Trim & "," & paraPrintCode
                        .ExecuteQuery("UPDATE ser_defaults SET Default_Printing_List = '" & TmpStr & "' Where Rpt_Code =" & paraSourceConfigCode)
                    End If
                Else
                    ' A new row gets a single space in its text fields and "|0" for item
                    ' groups. Its printing list stays blank, so paraPrintCode becomes the
                    ' default print type but is not added to the list on this path.
                    .InsertRecord("ser_defaults")
                    .SetFieldValue("Rpt_Code", paraSourceConfigCode)
                    .SetFieldValue("Comp_Code", " ")
                    .SetFieldValue("Godown_Code", " ")
                    .SetFieldValue("Remarks_1", " ")
                    .SetFieldValue("Remarks_2", " ")
                    .SetFieldValue("Remarks_3", " ")
                    .SetFieldValue("Default_Print_Type", paraPrintCode)
                    .SetFieldValue("Default_Price_List", " ")
                    .SetFieldValue("Cust_Codes_For_Cash_Cust", " ")
                    .SetFieldValue("Default_Printing_List", " ")
                    .SetFieldValue("Default_Account_Groups", " ")
                    .SetFieldValue("Profit_Settings", " ")
                    .SetFieldValue("Barcode_Qty_Seperator", " ")
                    .SetFieldValue("Default_Item_Groups", "|0")
                    .SetFieldValue("Default_Lot_PreFix", " ")
                    .SetFieldValue("Default_Tax_Type_Codes", " ")
                    .Update()
                End If
                .CommitTransaction()
                BeginTransStatus = True
                ' Always returns True when it gets here; any failure is thrown instead of
                ' returning False.
                Return True
            End With
        Catch ex As Exception
            ' Undoes the ser_defaults change made in this transaction before the error is
            ' thrown again.
            If BeginTransStatus = True Then
                ClsGlobalBase.ClsLogicGlobal.PropLogicDB.RollBackTransaction()
            End If
            Throw ex
        End Try
    End Function
End Class
