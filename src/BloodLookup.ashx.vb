Imports System.Web
Imports System.Web.Script.Serialization
Imports Cylaza.Mediware.CAS.Core

''' <summary>
''' The look-up of the form's component list: BloodLookup.ashx?list=components gives the blood
''' components and ?list=types the RBC types, as JSON [{label, value}] with the name and the code.
''' </summary>
Public Class BloodLookup
    Implements IHttpHandler

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim objBloodBankBLL As New BloodBankBLL
        Dim dt As DataTable = If(context.Request("list") = "types", objBloodBankBLL.GetRBCTypes(), objBloodBankBLL.GetBloodComponents())
        Dim items = dt.Rows.Cast(Of DataRow)().Select(Function(row) New With {.label = CStr(row("name")), .value = CStr(row("code"))})
        context.Response.ContentType = "application/json"
        context.Response.Write(New JavaScriptSerializer().Serialize(items.ToArray()))
    End Sub

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property
End Class
