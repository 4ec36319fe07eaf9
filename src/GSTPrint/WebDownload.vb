' Extends WebClient so each request it creates gets the Timeout property's value, set in
' GetWebRequest; the parameterless constructor uses 600000 ms.
Imports System
Imports System.Net
Public Class WebDownload
    Inherits WebClient
    ' Timeout in milliseconds, default = 600,000 msec (10 minutes)
    Public Property Timeout() As Integer
        Get
            Return m_Timeout
        End Get
        Set(ByVal value As Integer)
            m_Timeout = value
        End Set
    End Property
    Private m_Timeout As Integer
    Public Sub New()
        Me.New(600000)
    End Sub

    Public Sub New(ByVal timeout As Integer)
        Me.Timeout = timeout
    End Sub

    Protected Overrides Function GetWebRequest(ByVal address As Uri) As WebRequest
        Dim request = MyBase.GetWebRequest(address)
        If request IsNot Nothing Then
            ' Timeout is read only when a request is created, so changing it affects later
            ' requests, not one already created.
            request.Timeout = Timeout
        End If
        Return request
    End Function
End Class
