' The lookup lists of the pharmacy store's pages: the matches of Word for ReqType, as a JSON array of {code, name}.
Partial Public Class PharmacyStore_PharmacyStoreAjaxRequest
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim _genFun As New Cylaza.Mediware.CAS.Core.GenFunction
        Dim _PharmacyStoreBLL As New Cylaza.Mediware.CAS.Domain.PharmacyStoreBLL
        Dim _DataTable As New DataTable
        ' With no signed-in user, Response.Redirect ends the response, so no list is written.
        _genFun.CheckSession()
        ' A missing or unknown ReqType leaves _DataTable with no rows, so the answer is "[]".
        Select Case Request("ReqType")
            Case "INPN_GetPurchaseorderMedicineDetails"
                _DataTable = _PharmacyStoreBLL.GetItemsByName(Request("Word"))
            Case "INPN_GetStoreSupplierDetails"
                ' Suppliers are limited to the store kept in the session, not one named in the
                ' request.
                _DataTable = _PharmacyStoreBLL.GetSupplierByName(CStr(Session("StoreCounter")), Request("Word"))
        End Select
        Dim list As New List(Of Dictionary(Of String, String))
        For Each row As DataRow In _DataTable.Rows
            ' Reads the first two columns by position. CStr throws on a DBNull value.
            list.Add(New Dictionary(Of String, String) From {{"code", CStr(row(0))}, {"name", CStr(row(1))}})
        Next
        Response.ContentType = "application/json"
        ' Each dictionary is written as an object, for example [{"code":"SU001","name":"..."}].
        Response.Write(New Script.Serialization.JavaScriptSerializer().Serialize(list))
    End Sub
End Class
