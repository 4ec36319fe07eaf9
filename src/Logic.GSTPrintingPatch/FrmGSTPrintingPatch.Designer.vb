<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGSTPrintingPatch
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGSTPrintingPatch))
        Me.tblPanelMain = New Logic.NET.UI.Controls.ucTableLayoutPanel(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstConfigurations = New System.Windows.Forms.ListView()
        Me.colCategory = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colConfiguration = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnSavePrinting = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.cmbBranchSelection = New Logic.NET.UI.Controls.ucLogicCombo(Me.components)
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.txtPrintingName = New System.Windows.Forms.TextBox()
        Me.tblPanelMain.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tblPanelMain
        '
        Me.tblPanelMain.ColumnCount = 2
        Me.tblPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.17308!))
        Me.tblPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 66.82692!))
        Me.tblPanelMain.Controls.Add(Me.Label1, 0, 3)
        Me.tblPanelMain.Controls.Add(Me.lstConfigurations, 0, 2)
        Me.tblPanelMain.Controls.Add(Me.TableLayoutPanel2, 0, 4)
        Me.tblPanelMain.Controls.Add(Me.cmbBranchSelection, 1, 1)
        Me.tblPanelMain.Controls.Add(Me.Label17, 0, 1)
        Me.tblPanelMain.Controls.Add(Me.lblHeader, 0, 0)
        Me.tblPanelMain.Controls.Add(Me.txtPrintingName, 1, 3)
        Me.tblPanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblPanelMain.Location = New System.Drawing.Point(0, 0)
        Me.tblPanelMain.Name = "tblPanelMain"
        Me.tblPanelMain.RowCount = 5
        Me.tblPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.tblPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.tblPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tblPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tblPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tblPanelMain.Size = New System.Drawing.Size(624, 524)
        Me.tblPanelMain.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(1, 460)
        Me.Label1.Margin = New System.Windows.Forms.Padding(1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(205, 23)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Save Printing As"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lstConfigurations
        '
        Me.lstConfigurations.CheckBoxes = True
        Me.lstConfigurations.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colCategory, Me.colConfiguration})
        Me.tblPanelMain.SetColumnSpan(Me.lstConfigurations, 2)
        Me.lstConfigurations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstConfigurations.GridLines = True
        Me.lstConfigurations.Location = New System.Drawing.Point(3, 64)
        Me.lstConfigurations.Name = "lstConfigurations"
        Me.lstConfigurations.Size = New System.Drawing.Size(618, 392)
        Me.lstConfigurations.TabIndex = 3
        Me.lstConfigurations.UseCompatibleStateImageBehavior = False
        Me.lstConfigurations.View = System.Windows.Forms.View.Details
        '
        'colCategory
        '
        Me.colCategory.Text = "Category"
        Me.colCategory.Width = 225
        '
        'colConfiguration
        '
        Me.colConfiguration.Text = "Configuration"
        Me.colConfiguration.Width = 351
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.tblPanelMain.SetColumnSpan(Me.TableLayoutPanel2, 2)
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.btnSavePrinting, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnClose, 3, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 487)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(618, 34)
        Me.TableLayoutPanel2.TabIndex = 5
        '
        'btnSavePrinting
        '
        Me.btnSavePrinting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSavePrinting.Location = New System.Drawing.Point(429, 3)
        Me.btnSavePrinting.Name = "btnSavePrinting"
        Me.btnSavePrinting.Size = New System.Drawing.Size(90, 28)
        Me.btnSavePrinting.TabIndex = 0
        Me.btnSavePrinting.Text = "&Save"
        Me.btnSavePrinting.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnClose.Location = New System.Drawing.Point(525, 3)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 28)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'cmbBranchSelection
        '
        Me.cmbBranchSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbBranchSelection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBranchSelection.FormattingEnabled = True
        Me.cmbBranchSelection.ListIndex = -1
        Me.cmbBranchSelection.Location = New System.Drawing.Point(207, 40)
        Me.cmbBranchSelection.Margin = New System.Windows.Forms.Padding(0, 1, 0, 3)
        Me.cmbBranchSelection.Name = "cmbBranchSelection"
        Me.cmbBranchSelection.Size = New System.Drawing.Size(417, 21)
        Me.cmbBranchSelection.TabIndex = 2
        '
        'Label17
        '
        Me.Label17.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label17.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(1, 40)
        Me.Label17.Margin = New System.Windows.Forms.Padding(1)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(205, 20)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = "Import Bill Series For Branch"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHeader
        '
        Me.lblHeader.BackColor = System.Drawing.Color.SteelBlue
        Me.tblPanelMain.SetColumnSpan(Me.lblHeader, 2)
        Me.lblHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.White
        Me.lblHeader.Location = New System.Drawing.Point(3, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(618, 39)
        Me.lblHeader.TabIndex = 0
        Me.lblHeader.Text = "GST Printing"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPrintingName
        '
        Me.txtPrintingName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPrintingName.Location = New System.Drawing.Point(207, 459)
        Me.txtPrintingName.Margin = New System.Windows.Forms.Padding(0)
        Me.txtPrintingName.Multiline = True
        Me.txtPrintingName.Name = "txtPrintingName"
        Me.txtPrintingName.Size = New System.Drawing.Size(417, 25)
        Me.txtPrintingName.TabIndex = 5
        '
        'FrmGSTPrintingPatch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 524)
        Me.Controls.Add(Me.tblPanelMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmGSTPrintingPatch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LOGIC GST Printing Settings"
        Me.tblPanelMain.ResumeLayout(False)
        Me.tblPanelMain.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tblPanelMain As Logic.NET.UI.Controls.ucTableLayoutPanel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents cmbBranchSelection As Logic.NET.UI.Controls.ucLogicCombo
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnSavePrinting As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lstConfigurations As System.Windows.Forms.ListView
    Friend WithEvents colCategory As System.Windows.Forms.ColumnHeader
    Friend WithEvents colConfiguration As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPrintingName As System.Windows.Forms.TextBox
End Class
