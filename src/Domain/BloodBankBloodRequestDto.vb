Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' A blood requisition as the form hands it to BloodBankBLL.InsertBloodRequisition: the request
    ''' header, its clinical details and the requested components.
    ''' </summary>
    Public Class BloodBankBloodRequestDto
        Public Property BloodRequestCode As String
        ''' <summary>
        ''' Patient through User fill the bloodrequest header columns br_ptno to br_user, in the
        ''' order of InsertBloodRequisition's column list.
        ''' </summary>
        Public Property Patient As String
        Public Property BloodGroup As String
        Public Property IPNO As String
        Public Property BedNo As String
        Public Property Indication As String
        Public Property RequestedDoctor As String
        Public Property commonremark As String
        ''' <summary>
        ''' Each Char field left at its default Char(0) is stored as NULL; a set letter is stored as
        ''' one-character text.
        ''' </summary>
        Public Property PreTransfuse As Char
        Public Property RemarkPreTransfuse As String
        Public Property ReasonPreTransfuse As Char
        Public Property RemarkReason As String
        Public Property PregHO As Char
        Public Property RemarksPregHO As String
        ''' <summary>
        ''' Date cannot be Nothing, so an unset RequestedDT or RequiredDT is sent as Date.MinValue
        ''' rather than NULL.
        ''' </summary>
        Public Property RequestedDT As Date
        Public Property RequiredDT As Date
        Public Property Emergency As Char
        Public Property RequestType As Char
        Public Property GroupTestLab As Char
        Public Property SampleCollected As Char
        Public Property User As String
        ''' <summary>
        ''' Diagnosis through StillBirth fill the single bloodrequestclinical row.
        ''' </summary>
        Public Property Diagnosis As String
        Public Property Bloodborn As String
        Public Property BloodbornRemarks As String
        Public Property HB As String
        Public Property Freshfrozen As String
        Public Property Platelet As String
        Public Property Packedred As String
        Public Property Required As String
        Public Property Wholeblood As String
        Public Property Cryoprecipitate As String
        Public Property RequiredOther As String
        Public Property HDNB As String
        Public Property StillBirth As String
        ''' <summary>
        ''' Each item becomes one bloodrequestdetl row; a Nothing list makes the save fail and
        ''' return "".
        ''' </summary>
        Public Property RequestedComponents As List(Of BloodBankBloodRequestDETAILSDto)
    End Class
End Namespace
