Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class PharmacyStore_QuotationEnquiry
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Creates, views, edits and cancels quotation enquiries sent to pharmacy-store suppliers. Page
    ''' state lives in hidden fields: hidqueslno holds the serial of the enquiry on screen, and an
    ''' empty value means a new enquiry. fillItemRepeater is the hub: it either loads a saved
    ''' enquiry and locks the supplier ticks, or resets the form, and it runs after load, select,
    ''' new, close, save and cancel. Item rows have no server-side store, so
    ''' RptItemEntry_ItemCommand rebuilds them from hidden fields on each command and rebinds.
    ''' SaveFunction sends one master record per ticked supplier plus the shared item list; saving a
    ''' loaded enquiry first requires a reason in DivReasonDialog, and most handlers re-run the
    ''' client SetDatatable() script after the postback.
    ''' </summary>
    Dim _DtList As New DataTable
    Dim _genFun As New GenFunction
    Dim _PharmacyStoreBLL As New Cylaza.Mediware.CAS.Domain.PharmacyStoreBLL

    ''' <summary>
    ''' Checks the session first, then seeds the form only on the first request. FillSupplier must
    ''' run before fillItemRepeater, because fillItemRepeater walks rptSupplier.Items and reads the
    ''' select-all checkbox from the supplier header.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            _genFun.CheckSession()
            If Not IsPostBack Then
                ' Formats the date as two-digit day, two-digit month and four-digit year with
                ' slashes, whatever the server culture. FillSearchRepeater uses the same
                ' dd/MM/yyyy pattern when it parses user dates.
                txtEnqDate.Value = Date.Now.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
                ' The next enquiry number is keyed by the store counter and head-office code held
                ' in session. fillItemRepeater's reset branch fetches it the same way whenever no
                ' enquiry is selected.
                txtenqNo.Value = (New PharmacyStoreBLL).GetQuotationEnquiryNo(CStr(Session("StoreCounter")), CStr(Session("HoCode")))
                FillSupplier()
                fillItemRepeater()
            End If
            ' Runs on postbacks too, so the container is resized on every response. Its height is
            ' the window height minus the title bar height (0 when no .TitleDisplay exists) minus
            ' 30 pixels.
            _genFun.RunScript(Me, "$('#divQuotationEnquiry').css({ height: $(window).height() -( ($('.TitleDisplay').height() || 0)+30)+ 'px' });", False)
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodInfo.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Binds suppliers only when the query returns rows. With an empty table the repeater is left
    ''' unbound and the SetDatatable() script is not registered from here.
    ''' </summary>
    Private Sub FillSupplier()
        Dim _DataTable = New DataTable()
        Try
            ' Suppliers are filtered by the trimmed store counter from session.
            _DataTable = (New PharmacyStoreBLL).GetAllSupplier(Trim(CStr(Session("StoreCounter"))))
            If (_DataTable.Rows.Count > 0) Then
                Me.rptSupplier.DataSource = _DataTable
                Me.rptSupplier.DataBind()
                _genFun.RunScript(Me, "SetDatatable();", True)
            End If

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodInfo.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Works in two modes chosen by hidqueslno. When it is non-empty, the saved enquiry is loaded
    ''' and shown read-only for suppliers. When it is empty, the form is reset to a blank new
    ''' enquiry with a fresh number and an empty item grid.
    ''' </summary>
    Private Sub fillItemRepeater()
        Dim _DataTable = New DataTable()
        Try
            If Me.hidqueslno.Value.Trim.Length > 0 Then

                Dim strCondition As String = ""
                If Len(Trim(Me.hidqueslno.Value)) > 0 Then
                    ' The fragment is appended to the query inside the BLL. Single quotes are
                    ' doubled so a value stays inside the SQL literal; for example O'B becomes
                    ' O''B.
                    strCondition = strCondition + "      AND quotenquirymast.QEC_SLNO  = '" & Me.hidqueslno.Value.Trim.Replace("'", "''") & "' "
                End If
                _DataTable = New PharmacyStoreBLL().GetEnquiryDetails(strCondition)
                If _DataTable.Rows.Count > 0 Then
                    ' Header values (date, number, remarks, supplier, cancel flag) are read from
                    ' the first detail row only. A DBNull in any of them blanks the matching
                    ' field.
                    If Not IsDBNull(_DataTable.Rows(0)("QED_DATE")) Then
                        Me.txtEnqDate.Value = _DataTable.Rows(0)("QED_DATE")
                    Else
                        Me.txtEnqDate.Value = ""
                    End If
                    If Not IsDBNull(_DataTable.Rows(0)("QE_NO")) Then
                        Me.txtenqNo.Value = _DataTable.Rows(0)("QE_NO")
                    Else
                        Me.txtenqNo.Value = ""
                    End If
                    If Not IsDBNull(_DataTable.Rows(0)("QEC_REMARKS")) Then
                        Me.txtremarks.Value = _DataTable.Rows(0)("QEC_REMARKS")
                    Else
                        Me.txtremarks.Value = ""
                    End If
                    ' Every supplier checkbox is disabled in this mode, so the supplier of a
                    ' loaded enquiry cannot be changed from the grid. Only the row whose hidden
                    ' code equals the first row's SU_CODE is ticked and highlighted; the others
                    ' are unticked and lose the highlight. When SU_CODE is DBNull, the ticks are
                    ' left as they were but are still disabled.
                    For Each item As RepeaterItem In rptSupplier.Items
                        If Not IsDBNull(_DataTable.Rows(0)("SU_CODE")) Then
                            If CType(item.FindControl("hdnSupCode"), HtmlInputHidden).Value.Trim = _DataTable.Rows(0)("SU_CODE") Then
                                CType(item.FindControl("chkRoWSelect"), CheckBox).Checked = True
                                CType(item.FindControl("trSup"), HtmlTableRow).Style.Add("background", "#dac68d")
                            Else
                                CType(item.FindControl("chkRoWSelect"), CheckBox).Checked = False
                                CType(item.FindControl("trSup"), HtmlTableRow).Style.Remove("background")
                            End If
                        End If
                        CType(item.FindControl("chkRoWSelect"), CheckBox).Enabled = False
                    Next
                    ' Controls(0).Controls(0) reaches the header template of rptSupplier, where
                    ' the select-all checkbox lives. It is disabled for the same reason the row
                    ' checkboxes are.
                    CType(rptSupplier.Controls(0).Controls(0).FindControl("chkSelectAll"), CheckBox).Enabled = False
                    ' Binds the whole detail table to the item grid. One repeater row is produced
                    ' per detail row.
                    Me.RptItemEntry.DataSource = _DataTable
                    Me.RptItemEntry.DataBind()
                    ' All three actions are first enabled for a saved enquiry. A QEC_CANCEL value
                    ' of "Y" then disables them again, making the enquiry read-only.
                    Me.btnEnqCancel.Enabled = True
                    Me.btnPrint.Enabled = True
                    Me.btnSave.Enabled = True
                    If Not IsDBNull(_DataTable.Rows(0)("QEC_CANCEL")) AndAlso _DataTable.Rows(0)("QEC_CANCEL") = "Y" Then
                        Me.btnEnqCancel.Enabled = False
                        Me.btnSave.Enabled = False
                        Me.btnPrint.Enabled = False
                        ' For a cancelled enquiry, the per-row edit and delete images are hidden.
                        ' This stops the EditRow and DeleteRow commands from being raised on it.
                        For Each item As RepeaterItem In RptItemEntry.Items
                            CType(item.FindControl("imgDelete"), Image).Visible = False
                            CType(item.FindControl("imgedit"), Image).Visible = False
                        Next
                        ' The last control of RptItemEntry is the footer item, and lstrow is its
                        ' entry row. Hiding it removes the AddRow input line from a cancelled
                        ' enquiry.
                        CType(RptItemEntry.Controls(RptItemEntry.Controls.Count - 1).Controls(0).FindControl("lstrow"), HtmlTableRow).Visible = False
                    End If
                End If
            Else
                ' The reset branch supplies a fresh date and enquiry number and blanks the
                ' remarks. It then unticks and re-enables every supplier so a new set can be
                ' chosen.
                Me.txtEnqDate.Value = Date.Now.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
                Me.txtenqNo.Value = (New PharmacyStoreBLL).GetQuotationEnquiryNo(CStr(Session("StoreCounter")), CStr(Session("HoCode")))
                Me.txtremarks.Value = ""
                For Each item As RepeaterItem In rptSupplier.Items
                    CType(item.FindControl("chkRoWSelect"), CheckBox).Checked = False
                    CType(item.FindControl("chkRoWSelect"), CheckBox).Enabled = True
                    CType(item.FindControl("trSup"), HtmlTableRow).Style.Remove("background")
                Next

                CType(rptSupplier.Controls(0).Controls(0).FindControl("chkSelectAll"), CheckBox).Enabled = True
                ' Binding an empty DataTable still creates the header and footer templates. This
                ' keeps the footer entry row that RptItemEntry_ItemCommand reads through the
                ' repeater's last control.
                Me.RptItemEntry.DataSource = New DataTable
                Me.RptItemEntry.DataBind()
                ' Cancel and print are disabled because nothing has been saved yet. Save stays
                ' enabled.
                Me.btnEnqCancel.Enabled = False
                Me.btnPrint.Enabled = False
                Me.btnSave.Enabled = True
            End If
            _genFun.RunScript(Me, "SetDatatable();", False)
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodInfo.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Builds an AND-joined condition from the filled search boxes and binds the matching enquiry
    ''' masters to RptSearch. The from-date is passed as a separate argument rather than through the
    ''' condition string.
    ''' </summary>
    Private Sub FillSearchRepeater()
        Dim _DataTable As New DataTable
        Try
            ' When From Date is blank, this stays at the default Date value and is still passed to
            ' GetEnquiryMaster.
            Dim _enqDate As DateTime = New Date
            Dim strCondition As String = ""
            Dim strenqNo As String = ""
            Dim strSupCode As String = ""

            If Me.txtFrmDate.Value.Trim.Length > 0 Then
                ' A non-empty date that ConvertToDate rejects for the dd/MM/yyyy pattern stops the
                ' search with a warning and focuses the field.
                If Not _genFun.ConvertToDate(Me.txtFrmDate.Value.Trim, _enqDate, "dd/MM/yyyy") Then
                    _genFun.RunScript(Me, "ShowError('Warning','Invalid From Date ');", True)
                    Me.txtFrmDate.Focus()
                    Exit Sub
                End If
            End If
            ' The supplier text box must equal the hidden supplier name. A typed name that differs
            ' from it is rejected before any query runs.
            If Len(Trim(Me.txtSupplierName.Value)) > 0 And Me.txtSupplierName.Value <> Me.hidSupplierName.Value Then
                _genFun.RunScript(Me, "ShowError('Warning','Please select a valid supplier ');", True)
                Exit Sub
            End If
            ' Len(...) on the right is converted to Boolean, so any non-zero length counts as
            ' True. The plain And evaluates both sides.
            If Len(Trim(Me.txtSupplierName.Value)) > 0 And Len(Trim(Me.hidSupplierCode.Value)) Then
                strSupCode = Me.hidSupplierCode.Value
                strCondition = strCondition + "      AND quotenquirymast.su_code  = '" & strSupCode.Trim().Replace("'", "''") & "' "
            End If
            If Me.txtEnquiryNo.Text.Trim.Length > 0 Then
                strenqNo = Me.txtEnquiryNo.Text
                ' Left-pads the enquiry number to six digits with zeros, so "42" becomes "000042".
                ' A number that is already six or more characters long is left unchanged.
                strenqNo = strenqNo.PadLeft(6, "0"c)
                strCondition = strCondition + "      AND quotenquirymast.QE_NO  = '" & strenqNo.Trim().Replace("'", "''") & "' "
            End If
            _DataTable = New PharmacyStoreBLL().GetEnquiryMaster(_enqDate, strCondition)
            ' Both branches rebind the grid. An empty result binds an empty table, which clears
            ' results from an earlier search.
            If _DataTable.Rows.Count > 0 Then
                Me.RptSearch.DataSource = _DataTable
                Me.RptSearch.DataBind()
            Else
                Me.RptSearch.DataSource = New DataTable
                Me.RptSearch.DataBind()
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodInfo.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the item grid commands: AddRow, DeleteRow, Clear and EditRow. Each command rebuilds
    ''' a fresh DataTable from hidden fields in the bound rows and, where needed, rebinds. The entry
    ''' row is the footer, reached as the repeater's last control. hdnEditMode ties EditRow to the
    ''' following AddRow: "E" means the footer holds an existing row being edited.
    ''' </summary>
    Protected Sub RptItemEntry_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles RptItemEntry.ItemCommand
        Try
            Dim dt As New DataTable
            Dim dr As DataRow
            Dim RCnt As Integer = 0
            Dim SlNo As Integer = 0
            Dim i As Integer
            Dim EditRowFound As Integer = 0

            ' Columns added by name only are typed as String. Numbers such as Slno and Qty are
            ' therefore held as text here.
            dt.Columns.Add("Slno")
            dt.Columns.Add("IT_CODE")
            dt.Columns.Add("ITC_DESC")
            dt.Columns.Add("Qty")
            dt.Columns.Add("ITC_PURTYPE")
            dt.Columns.Add("qtyType")

            Select Case e.CommandName
                Case "AddRow"
                    With RptItemEntry.Controls(RptItemEntry.Controls.Count - 1).Controls(0)
                        ' Blank item or quantity stops the add with a warning. These early exits
                        ' register SetDatatable() themselves because they return before the call
                        ' at the end of the method.
                        If CType(.FindControl("txtitem"), HtmlInputText).Value.Trim.Length = 0 Then
                            _genFun.RunScript(Me, "ShowError('Warning','Item cannot be blank');", True)
                            CType(.FindControl("txtitem"), HtmlInputText).Focus()
                            _genFun.RunScript(Me, "SetDatatable();", True)
                            Exit Sub
                        End If
                        If CType(.FindControl("txtqty"), HtmlInputText).Value.Trim.Length = 0 Then
                            _genFun.RunScript(Me, "ShowError('Warning','Qty cannot be blank');", True)
                            CType(.FindControl("txtqty"), HtmlInputText).Focus()
                            _genFun.RunScript(Me, "SetDatatable();", True)
                            Exit Sub
                        End If
                    End With
                    With RptItemEntry
                        dt.Clear()

                        ' Copies every bound row back into dt from its hidden fields. Converting
                        ' Slno to Integer throws on an empty value, which falls to the catch and
                        ' shows "Unable to add/update item".
                        For i = 0 To .Items.Count - 1
                            dr = dt.NewRow
                            dr("Slno") = CType(.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value
                            dr("IT_CODE") = CType(.Items(i).FindControl("hiditcode"), HtmlInputHidden).Value
                            dr("ITC_DESC") = CType(.Items(i).FindControl("hiditem"), HtmlInputHidden).Value
                            dr("Qty") = CType(.Items(i).FindControl("hidqty"), HtmlInputHidden).Value
                            dr("ITC_PURTYPE") = CType(.Items(i).FindControl("hidpurtype"), HtmlInputHidden).Value
                            dr("qtyType") = CType(.Items(i).FindControl("hidqtytype"), HtmlInputHidden).Value
                            SlNo = dr("Slno")
                            dt.Rows.Add(dr)
                        Next
                    End With
                    With RptItemEntry.Controls(RptItemEntry.Controls.Count - 1).Controls(0)
                        dr = dt.NewRow
                        dr("Slno") = RCnt + 1

                        ' When not editing, an IT_CODE already in the grid is rejected as a
                        ' duplicate. When editing ("E"), the existing row whose Slno equals the
                        ' footer's hidItemSlno is taken, edit mode is reset to "0", and the fields
                        ' below overwrite that row in place. For example, after EditRow on serial
                        ' 3, this branch fetches row 3 and no new row is appended.
                        If dt.Select("IT_CODE='" & CType(.FindControl("hiditcode"), HtmlInputHidden).Value & "'").Count <> 0 And Me.hdnEditMode.Value.Trim <> "E" Then
                            _genFun.RunScript(Me, "ShowError('Warning','Item Duplicate ');", False)
                            CType(.FindControl("txtItem"), HtmlInputText).Focus()
                            Exit Sub
                        ElseIf dt.Select("Slno='" & CType(.FindControl("hidItemSlno"), HtmlInputHidden).Value.Trim & "'").Count <> 0 And Me.hdnEditMode.Value = "E" Then
                            Me.hdnEditMode.Value = "0"
                            EditRowFound = 1
                            ' FirstOrDefault comes from LINQ over the DataRow array returned by
                            ' Select.
                            dr = dt.Select("Slno='" & CType(.FindControl("hidItemSlno"), HtmlInputHidden).Value.Trim & "'").FirstOrDefault
                        Else
                            dr("Slno") = RCnt + 1
                        End If
                        dr("IT_CODE") = CType(.FindControl("hiditcode"), HtmlInputHidden).Value
                        dr("ITC_DESC") = CType(.FindControl("txtitem"), HtmlInputText).Value
                        dr("Qty") = CType(.FindControl("txtqty"), HtmlInputText).Value
                        ' ITC_PURTYPE stores the quantity-type option's value, while qtyType
                        ' stores its displayed text. EditRow later restores the select from the
                        ' value.
                        dr("ITC_PURTYPE") = CType(.FindControl("cmbQtyType"), HtmlSelect).Value
                        dr("qtyType") = CType(.FindControl("cmbQtyType"), HtmlSelect).Items(CType(.FindControl("cmbQtyType"), HtmlSelect).SelectedIndex).Text
                        SlNo = dr("Slno")
                        ' An edited row is already part of dt, so only a genuinely new row is
                        ' appended. After AcceptChanges the table is rebound, which recreates the
                        ' footer.
                        If EditRowFound <> 1 Then dt.Rows.Add(dr)
                        dt.AcceptChanges()
                        RptItemEntry.DataSource = dt
                        RptItemEntry.DataBind()

                        ' The footer is looked up again after DataBind because the old footer
                        ' controls were replaced.
                        RptItemEntry.Controls(RptItemEntry.Controls.Count - 1).Controls(0).FindControl("txtitem").Focus()
                    End With

                Case "DeleteRow"
                    With RptItemEntry
                        For i = 0 To .Items.Count - 1
                            ' Only rows whose hidden serial differs from the command argument are
                            ' copied. The row clicked for deletion is therefore dropped and the
                            ' rest are rebound.
                            If e.CommandArgument <> CType(.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value Then
                                dr = dt.NewRow
                                dr("IT_CODE") = CType(.Items(i).FindControl("hiditcode"), HtmlInputHidden).Value
                                dr("ITC_DESC") = CType(.Items(i).FindControl("hiditem"), HtmlInputHidden).Value
                                dr("Qty") = CType(.Items(i).FindControl("hidqty"), HtmlInputHidden).Value
                                dr("ITC_PURTYPE") = CType(.Items(i).FindControl("hidpurtype"), HtmlInputHidden).Value
                                dr("qtyType") = CType(.Items(i).FindControl("hidqtytype"), HtmlInputHidden).Value
                                dt.Rows.Add(dr)
                            End If
                        Next
                        dt.AcceptChanges()
                        .DataSource = dt
                        .DataBind()
                    End With
                Case "Clear"
                    ' Clear resets only the footer inputs and sets the quantity type back to "N".
                    ' Bound rows are untouched and no rebind occurs.
                    With RptItemEntry.Controls(RptItemEntry.Controls.Count - 1).Controls(0)
                        CType(.FindControl("hiditcode"), HtmlInputHidden).Value = ""
                        CType(.FindControl("txtitem"), HtmlInputText).Value = ""
                        CType(.FindControl("txtqty"), HtmlInputText).Value = ""
                        CType(.FindControl("cmbQtyType"), HtmlSelect).Value = "N"
                    End With
                Case "EditRow"

                    ' Sets edit mode and copies the matching row's serial, code, description,
                    ' quantity and purchase type into the footer. The next AddRow uses the footer
                    ' serial to overwrite that row. The grid itself is not rebound here.
                    Me.hdnEditMode.Value = "E"
                    dt.Clear()

                    For i = 0 To RptItemEntry.Items.Count - 1
                        If e.CommandArgument = CType(RptItemEntry.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value Then
                            With RptItemEntry.Controls(RptItemEntry.Controls.Count - 1).Controls(0)
                                CType(.FindControl("hidItemSlno"), HtmlInputHidden).Value = CType(RptItemEntry.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value
                                CType(.FindControl("hiditcode"), HtmlInputHidden).Value = CType(RptItemEntry.Items(i).FindControl("hiditcode"), HtmlInputHidden).Value
                                CType(.FindControl("txtitem"), HtmlInputText).Value = CType(RptItemEntry.Items(i).FindControl("hiditem"), HtmlInputHidden).Value
                                CType(.FindControl("txtqty"), HtmlInputText).Value = CType(RptItemEntry.Items(i).FindControl("hidqty"), HtmlInputHidden).Value
                                CType(.FindControl("cmbQtyType"), HtmlSelect).Value = CType(RptItemEntry.Items(i).FindControl("hidpurtype"), HtmlInputHidden).Value
                            End With
                        End If
                    Next
                    RptItemEntry.Controls(RptItemEntry.Controls.Count - 1).Controls(0).FindControl("txtitem").Focus()
                    _genFun.RunScript(Me, "SetDatatable();", False)
            End Select
        Catch ex As Exception
            ' Any exception in a command shows a generic warning and is logged.
            _genFun.RunScript(Me, "ShowError('Warning','Unable to add/update item');", True)
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodInfo.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
        ' Reached when the Select finishes normally or after an exception is caught. The Exit Sub
        ' paths above return before it.
        _genFun.RunScript(Me, "SetDatatable();", False)
    End Sub
    ''' <summary>
    ''' Switches to the search panel and clears every criterion, including the hidden supplier name
    ''' and code. It also binds empty results, so an old search is not shown again.
    ''' </summary>
    Protected Sub btnView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnView.Click
        Me.divQuEntry.Visible = False
        Me.divViewPrevious.Visible = True
        Me.txtEnquiryNo.Text = ""
        Me.txtFrmDate.Value = ""
        Me.txtSupplierName.Value = ""
        Me.hidSupplierName.Value = ""
        Me.hidSupplierCode.Value = ""
        Me.RptSearch.DataSource = New DataTable
        Me.RptSearch.DataBind()
        _genFun.RunScript(Me, "SetDatatable();", True)
    End Sub
    ''' <summary>
    ''' Returns to the entry panel with hidqueslno cleared. fillItemRepeater then resets to a blank
    ''' new enquiry.
    ''' </summary>
    Protected Sub btnclose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnclose.Click
        Me.divQuEntry.Visible = True
        Me.divViewPrevious.Visible = False
        Me.hidqueslno.Value = ""
        fillItemRepeater()
        _genFun.RunScript(Me, "SetDatatable();", True)
    End Sub
    Protected Sub QuotSearch_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuotSearch.ServerClick
        ' At least one of enquiry number, from-date or supplier must be filled before
        ' FillSearchRepeater is called.
        If Me.txtEnquiryNo.Text.Trim.Length = 0 AndAlso Me.txtFrmDate.Value.Trim.Length = 0 AndAlso Me.txtSupplierName.Value.Trim.Length = 0 Then
            _genFun.RunScript(Me, "ShowError('Warning','Please Enter Any Search Criteria');", True)
            _genFun.RunScript(Me, "SetDatatable();", True)
            Exit Sub
        Else
            FillSearchRepeater()
        End If
    End Sub
    ''' <summary>
    ''' Shows the entry panel and reloads through fillItemRepeater using whatever serial hidqueslno
    ''' carries in this postback. A non-empty serial loads that enquiry; an empty one resets the
    ''' form.
    ''' </summary>
    Protected Sub btnSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelect.Click
        Me.divQuEntry.Visible = True
        Me.divViewPrevious.Visible = False
        fillItemRepeater()
        _genFun.RunScript(Me, "SetDatatable();", False)
    End Sub
    Protected Sub btnNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNew.Click
        Me.divQuEntry.Visible = True
        Me.divViewPrevious.Visible = False
        ' Clears the serial and any leftover edit reason, so the reset branch runs and the next
        ' save is treated as new.
        Me.hidqueslno.Value = ""
        Me.txtReason.Value = ""
        fillItemRepeater()
    End Sub
    Protected Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
        ' Printing is done by the browser's print dialog on the rendered page.
        _genFun.RunScript(Me, "window.print();", True)
        _genFun.RunScript(Me, "SetDatatable();", False)
    End Sub
    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Passing False to Redirect lets the request finish instead of aborting the thread.
        Response.Redirect("~/SignIn.aspx", False)
    End Sub
    Protected Sub btnEnqCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEnqCancel.Click
        ' DivReasonDialog serves both cancellation and edit-saving. This shows it in cancel mode,
        ' with the cancel button visible and the save-edit button hidden; btnSave_Click shows the
        ' opposite pair.
        Me.DivReasonDialog.Visible = True
        Me.BtnSaveEdit.Visible = False
        Me.btncancelEnq.Visible = True
        Me.txtReason.Focus()
        _genFun.RunScript(Me, "SetDatatable();", False)
    End Sub
    Protected Sub btnResonDialogClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnResonDialogClose.Click
        Me.DivReasonDialog.Visible = False
        _genFun.RunScript(Me, "SetDatatable();", False)
    End Sub

    Protected Sub btncancelEnq_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btncancelEnq.ServerClick
        Dim EnqId As String = "False"
        ' Single quotes are removed from the reason rather than doubled. A return of "False" means
        ' the cancel failed. Any other value is treated as the enquiry serial and reloaded, which
        ' shows the cancelled, read-only state through fillItemRepeater's QEC_CANCEL check.
        EnqId = (New PharmacyStoreBLL).CancelQuotationEnquiry(Me.hidqueslno.Value.Trim, Me.txtReason.Value.Trim.Replace("'", ""))
        If EnqId = "False" Then
            _genFun.RunScript(Me, "ShowError('Warning','Data Not Cancelled')", False)
            _genFun.RunScript(Me, "SetDatatable();", False)
        Else
            _genFun.RunScript(Me, "ShowError('Info','Data Cancelled Successfully');", False)
            _genFun.RunScript(Me, "SetDatatable();", False)
            Me.DivReasonDialog.Visible = False
            Me.txtReason.Value = ""
            Me.hidqueslno.Value = EnqId
            fillItemRepeater()
        End If
        _genFun.RunScript(Me, "SetDatatable();", False)
    End Sub
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Try
            ' A loaded enquiry (non-empty serial) is not saved directly. Instead, the reason
            ' dialog opens in edit mode and BtnSaveEdit_ServerClick performs the save once a
            ' reason is given. A new enquiry saves at once.
            If Me.hidqueslno.Value.Trim.Length > 0 Then
                Me.DivReasonDialog.Visible = True
                Me.BtnSaveEdit.Visible = True
                Me.btncancelEnq.Visible = False
                Me.txtReason.Focus()
            Else
                SaveFunction()
                Me.DivReasonDialog.Visible = False
            End If
            Me.btnSave.Enabled = True
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodInfo.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFun.RunScript(Me, "ShowError('Warning','Failed to Save Quotation Enquiry ');", True)
            _genFun.RunScript(Me, "SetDatatable();", False)
            Me.btnSave.Enabled = True
        Finally
            _genFun.RunScript(Me, "SetDatatable();", False)
        End Try
    End Sub

    Protected Sub BtnSaveEdit_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSaveEdit.ServerClick
        ' An edit save needs a non-blank reason, which SaveFunction passes on as editreason.
        If Me.txtReason.Value.Trim.Length <= 0 Then
            _genFun.RunScript(Me, "ShowError('Warning','Reason connot be blank ')", True)
            Me.txtReason.Focus()
            _genFun.RunScript(Me, "SetDatatable();", False)
        Else
            SaveFunction()
        End If
    End Sub
    ''' <summary>
    ''' Validates in order: remarks, at least one item row, at least one ticked supplier, then the
    ''' item list. It builds one master DTO per ticked supplier, all sharing the serial, number,
    ''' remarks and reason, plus one detail DTO per item row. For example, 3 ticked suppliers and 4
    ''' item rows give a masterlist of 3 and an itemlist of 4, sent in one SaveQuotationEnquiry
    ''' call.
    ''' </summary>
    Private Sub SaveFunction()
        Try
            Dim objQuotationEnquiryDto As New QuotationEnquiryDto()
            Dim itemList As List(Of QuotationEnquiryDtlsDto)
            Dim masterlist As List(Of QuotationEnquiryMstDto)
            Dim EnqId As String
            Dim supTick As Boolean
            masterlist = New List(Of QuotationEnquiryMstDto)
            itemList = New List(Of QuotationEnquiryDtlsDto)
            With objQuotationEnquiryDto
                If Me.txtremarks.Value.Trim.Length <= 0 Then
                    _genFun.RunScript(Me, "ShowError('Warning','Remarks cannot be blank ');", True)
                    Me.txtremarks.Focus()
                    Me.btnSave.Enabled = True
                    _genFun.RunScript(Me, "SetDatatable();", True)
                    Exit Sub
                End If
                If Me.RptItemEntry.Items.Count <= 0 Then
                    _genFun.RunScript(Me, "ShowError('Warning','Cannot save without adding any item ');$('#RptItemEntry_txtitem').focus();", True)
                    Me.btnSave.Enabled = True
                    _genFun.RunScript(Me, "SetDatatable();", True)
                    Exit Sub
                End If
                supTick = False
                For Each supplierItem As RepeaterItem In rptSupplier.Items
                    If CType(supplierItem.FindControl("chkRoWSelect"), CheckBox).Checked Then
                        Dim objQuotationEnquiryMstDto As New QuotationEnquiryMstDto()
                        With objQuotationEnquiryMstDto
                            ' An empty serial goes to the BLL for a new enquiry. The loaded
                            ' enquiry's serial is sent when editing.
                            .qec_slno = Me.hidqueslno.Value.Trim
                            .qe_no = Me.txtenqNo.Value.Trim
                            .st_code = CStr(Session("StoreCounter"))
                            .su_code = CType(supplierItem.FindControl("hdnSupCode"), HtmlInputHidden).Value.Trim
                            ' Single quotes are stripped from remarks and reason, not escaped.
                            .qec_remarks = Me.txtremarks.Value.Trim.Replace("'", "")
                            .us_code = CStr(Session("UserCode"))
                            .mh_code = CStr(Session("HoCode"))
                            .qec_cancel = "N"
                            .editreason = Me.txtReason.Value.Trim.Replace("'", "")
                        End With
                        supTick = True
                        masterlist.Add(objQuotationEnquiryMstDto)
                    End If
                Next
                .masterlist = masterlist
                If Not supTick Then
                    _genFun.RunScript(Me, "ShowError('Warning','Please Select Supplier ');", True)
                    Me.btnSave.Enabled = True
                    _genFun.RunScript(Me, "SetDatatable();", True)
                    Exit Sub
                End If
                For Each item As RepeaterItem In RptItemEntry.Items
                    Dim objQuotationEnquiryDtlsDto As New QuotationEnquiryDtlsDto()
                    With objQuotationEnquiryDtlsDto
                        .it_code = CType(item.FindControl("hiditcode"), HtmlInputHidden).Value.Trim
                        .qdc_purtype = CType(item.FindControl("hidpurtype"), HtmlInputHidden).Value.Trim
                        ' Val reads the leading numeric part of the quantity text: "12.5" gives
                        ' 12.5, "12abc" gives 12 and "abc" gives 0.
                        .qdn_qty = Val(CType(item.FindControl("hidqty"), HtmlInputHidden).Value.Trim)
                        .qec_cancel = "N"
                    End With
                    itemList.Add(objQuotationEnquiryDtlsDto)
                Next
                .itemlist = itemList
                If .itemlist.Count <= 0 Then
                    _genFun.RunScript(Me, "ShowError('Warning','Cannot save without adding any item ');$('#RptItemEntry_txtitem').focus();", True)
                    Me.btnSave.Enabled = True
                    _genFun.RunScript(Me, "SetDatatable();", True)
                    Exit Sub
                End If

            End With

            EnqId = ""

            ' A return of "False" means the save failed. Any other value is taken as the saved
            ' enquiry's serial, stored in hidqueslno and reloaded, so the page switches to the
            ' saved view.
            EnqId = (New PharmacyStoreBLL).SaveQuotationEnquiry(objQuotationEnquiryDto)
            If EnqId = "False" Then
                _genFun.RunScript(Me, "ShowError('Warning','Data Not Saved')", False)
                _genFun.RunScript(Me, "SetDatatable();", False)
            Else
                _genFun.RunScript(Me, "ShowError('Info','Data Saved Successfully');", False)
                _genFun.RunScript(Me, "SetDatatable();", False)
                Me.txtReason.Value = ""
                Me.DivReasonDialog.Visible = False
                Me.hidqueslno.Value = EnqId
                fillItemRepeater()
            End If

            Me.btnSave.Enabled = True

        Catch ex As Exception
            Me.btnSave.Enabled = True
            _genFun.RunScript(Me, "ShowError('Error','Failed to save');", True)
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodInfo.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        Finally
            Me.btnSave.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Formats a quantity for binding. The number of decimal places comes from HON_DECIMAL in the
    ''' hospital inventory settings, or is 2 when that value is blank. DBNull is shown as 0, and
    ''' TriState.False turns off digit grouping; with 3 decimals, 1234.5 becomes "1234.500". The
    ''' settings are queried on every call and at least one settings row is required.
    ''' </summary>
    Protected Function FormatQty(ByVal Val As Object) As String
        Dim _DataTable As DataTable = New PharmacyStoreBLL().GetInventorySettingsForHospital()
        If _DataTable.Rows(0)("HON_DECIMAL").ToString.Trim.Length > 0 Then
            If IsDBNull(Val) Then
                FormatQty = FormatNumber(0, _DataTable.Rows(0)("HON_DECIMAL"), TriState.UseDefault, TriState.UseDefault, TriState.False)
            Else
                FormatQty = FormatNumber(CDbl(Val), _DataTable.Rows(0)("HON_DECIMAL"), TriState.UseDefault, TriState.UseDefault, TriState.False)
            End If
        Else
            If IsDBNull(Val) Then
                FormatQty = FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
            Else
                FormatQty = FormatNumber(CDbl(Val), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
            End If
        End If
    End Function

    ''' <summary>
    ''' DBNull gives "". The trimmed length decides whether to cut, but the cut is taken from the
    ''' untrimmed text, so "  abcdef" with a length of 4 returns "  ab".
    ''' </summary>
    Protected Function TrimString(ByVal obj As Object, ByVal Len As Integer) As String
        If IsDBNull(obj) Then
            Return ""
        Else
            If obj.ToString.Trim.Length > Len Then
                Return obj.ToString.Substring(0, Len)
            Else
                Return obj.ToString
            End If
        End If
    End Function
End Class
