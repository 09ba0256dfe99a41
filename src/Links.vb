''' <summary>
''' The edition check and the support address.
''' </summary>
Public NotInheritable Class Links

    ' The address opened by OpenRegisterLink and OpenSupportLink. A neutral placeholder.
    Public Const SupportUrl As String = "https://example.com/support"

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The licence check behind the five-file limit of LoadFiles. This build is the free edition:
    ''' the value is fixed, and no key, setting, date or environment variable changes it.
    ''' </summary>
    Public Shared ReadOnly Property IsFullVersion As Boolean
        Get
            Return False
        End Get
    End Property

End Class
