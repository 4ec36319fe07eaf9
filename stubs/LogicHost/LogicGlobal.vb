' Stand-in for the host's session classes (ClassLOGICGlobal, ClassGlobalBase, ClassAccessRights,
' SharedMethods): sign-in is not rebuilt, so the logged-in session comes from LogicHost.ini beside
' Logic.VB.Main.dll (key=value lines; a later line wins).
Imports LogicADONET

Namespace Logic.NET.Global

    Public Class ClassLOGICGlobal
        Public Property Cod_Code As String
        Public Property Financial_Year As String
        Public Property Cod_BranchCode As Integer
        Public Property Cod_OutletCode As Integer
        Public Property Cod_SoftwarePackage As String
        Public Property IsSupervisorUser As Boolean
        Public Property PropClsCompanyDetails As New ClassCompanyDetails
        Public Property PropLogicDB As ClassLogicDB
        ' The user's Sale_Invoice series codes, blank for all; ClassAccessRights hands it on.
        Friend VarSaleInvoiceSeries As String
        Private VarSettings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private VarDataPath As String
        ' The folder of Logic.VB.Main.dll, where LogicHost.ini lies.
        Private Shared ReadOnly VarFolder As String = Path.GetDirectoryName(GetType(ClassLOGICGlobal).Assembly.Location)

        Public Sub New()
            For Each VarLine As String In File.ReadAllLines(Path.Combine(VarFolder, "LogicHost.ini"))
                If VarLine.Contains("=") Then VarSettings(VarLine.Split("="c)(0).Trim) = VarLine.Substring(VarLine.IndexOf("="c) + 1).Trim
            Next
            Cod_Code = VarSettings("CompanyCode")
            PropClsCompanyDetails.CompanyName = VarSettings("CompanyName")
            Financial_Year = VarSettings("FinancialYear")
            Cod_BranchCode = CInt(VarSettings("BranchCode"))
            Cod_OutletCode = CInt(VarSettings("OutletCode"))
            Cod_SoftwarePackage = VarSettings("SoftwarePackage")
            IsSupervisorUser = VarSettings("Supervisor") = "1"
            VarSaleInvoiceSeries = VarSettings("SaleInvoiceSeries")
        End Sub

        ''' <summary>Takes the data folder from the settings; a relative one lies beside the settings.</summary>
        Public Sub DataPath(ByVal paraServer As String, ByVal paraPath As String)
            VarDataPath = Path.Combine(VarFolder, VarSettings("DataPath"))
        End Sub

        ''' <summary>Opens the company's database file in the data folder and takes the branch.</summary>
        Public Sub ConnectToCompany(ByVal paraCode As String, ByVal paraYear As String, ByVal paraBranchCode As Integer)
            PropLogicDB = New ClassLogicDB(Path.Combine(VarDataPath, paraCode & ".db"))
            Cod_Code = paraCode
            Financial_Year = paraYear
            Cod_BranchCode = paraBranchCode
        End Sub
    End Class

    Public Class ClassCompanyDetails
        Public Property CompanyName As String
    End Class

    Public Class ClassGlobalBase
        Public Property ClsLogicGlobal As ClassLOGICGlobal
        Public Property ClsAccessRights As Logic.NET.LogicCommDll.ClassAccessRights

        Public Sub New(ByVal paraClsLogicGlobal As ClassLOGICGlobal)
            ClsLogicGlobal = paraClsLogicGlobal
            ClsAccessRights = New Logic.NET.LogicCommDll.ClassAccessRights(paraClsLogicGlobal)
        End Sub
    End Class

End Namespace

Namespace Logic.NET.LogicCommDll

    Public Class ClassAccessRights
        Public Enum Access_Rights
            Sale_Invoice
        End Enum

        Private VarClsLogicGlobal As Logic.NET.Global.ClassLOGICGlobal

        Public Sub New(ByVal paraClsLogicGlobal As Logic.NET.Global.ClassLOGICGlobal)
            VarClsLogicGlobal = paraClsLogicGlobal
        End Sub

        ''' <summary>The series codes the user may use, as a SQL list; blank means all.</summary>
        Public Function GetAccessSQL(ByVal paraRight As Access_Rights) As String
            Return VarClsLogicGlobal.VarSaleInvoiceSeries
        End Function
    End Class

End Namespace

Namespace Logic.NET.Shared

    ''' <summary>The shared objects of the logged-in session.</summary>
    Public Class SharedMethods
        Public Shared Property ClsLOGICGlobal As Logic.NET.Global.ClassLOGICGlobal
        Public Shared Property ClsGlobalBaseShared As Logic.NET.Global.ClassGlobalBase
        Public Shared Property DbLogicDb As ClassLogicDB

        Public Shared Sub OpenConnections()
            ClsLOGICGlobal = New Logic.NET.Global.ClassLOGICGlobal
            ClsLOGICGlobal.DataPath("", "")
            ClsLOGICGlobal.ConnectToCompany(ClsLOGICGlobal.Cod_Code, ClsLOGICGlobal.Financial_Year, ClsLOGICGlobal.Cod_BranchCode)
            DbLogicDb = ClsLOGICGlobal.PropLogicDB
            ClsGlobalBaseShared = New Logic.NET.Global.ClassGlobalBase(ClsLOGICGlobal)
        End Sub

        Public Shared Sub DisplayError(ByVal ex As Exception)
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub
    End Class

End Namespace
