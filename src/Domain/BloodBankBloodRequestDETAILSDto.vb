Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>One requested component row of a blood requisition.</summary>
    Public Class BloodBankBloodRequestDETAILSDto
        Public Property BloodRequestCode As String
        Public Property SortOrder As Integer
        Public Property Component As String
        Public Property Type As String
        Public Property Pints As Integer
    End Class
End Namespace
