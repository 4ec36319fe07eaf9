Imports System.IO

''' <summary>
''' Holds the print layout that GSTPrint.exe downloads into the host's Common folder, beside this
''' program, as GST_PrintConfig.xml: a DataSet written with its schema.
''' </summary>
Public Module ModGSTPatchFile
    Private DsGSTPatch As New DataSet

    ''' <summary>
    ''' Reads GST_PrintConfig.xml from the program's own folder; False when there is none.
    ''' </summary>
    Public Function GetGSTPatchFile() As Boolean
        Dim VarFileName As String = Path.Combine(Path.GetDirectoryName(GetType(ModGSTPatchFile).Assembly.Location), "GST_PrintConfig.xml")
        DsGSTPatch = New DataSet
        If Not File.Exists(VarFileName) Then Return False
        DsGSTPatch.ReadXml(VarFileName)
        Return True
    End Function

    ''' <summary>
    ''' The layout's table of that name, in any case, or Nothing.
    ''' </summary>
    Public Function GetMasterTableTable(ByVal paraTableName As String) As DataTable
        Return DsGSTPatch.Tables(paraTableName)
    End Function
End Module
