<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="QuotationEnquiry.aspx.vb" Inherits="PharmacyStore_QuotationEnquiry" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="head" runat="server">
    <title>Quotation Enquiry</title>

    <link href="../node_modules/jquery-ui/dist/themes/cupertino/jquery-ui.min.css" rel="stylesheet"
        type="text/css" />
    <link href="../jqueryui/css/listbox.css" rel="stylesheet" />
    <script src="../node_modules/jquery/dist/jquery.min.js"></script>
    <script src="../node_modules/jquery-ui/dist/jquery-ui.min.js"></script>
    <script src="../jqueryui/js/listbox.js"></script>
    <script src="../js/Common.js"></script>
    
    <link rel="stylesheet" type="text/css" href="../css/EMRStyle.css" />
    <link rel="stylesheet" type="text/css" href="../css/EMRPatientRecord.css" />
    <script type="text/javascript">
        // The lookup's request URL (listbox.js) for the field sId and the typed word sCurWord; none for other fields.
        // Mono numbers the ids inside a repeater (RptItemEntry_ctl03_txtitem): the numbers are left out.
        function GetRequestUrl(sId, sCurWord) {
            var RequestUrl = "";
                switch (sId.replace(/_ctl\d+/g, "")) {
                    case "RptItemEntry_txtitem":
                        RequestUrl = "PharmacyStoreAjaxRequest.aspx?ReqType=INPN_GetPurchaseorderMedicineDetails&Word=" + escape(sCurWord) + "&stcode=" + '<%=Session("StoreCounter")%>';
                        break;
                    case "txtSupplierName":
                        RequestUrl = "PharmacyStoreAjaxRequest.aspx?ReqType=INPN_GetStoreSupplierDetails&Word=" + escape(sCurWord);
                        break;
            }
            return RequestUrl;
        }

        // Binds the tables' behaviour again after each load and partial postback: Select All ticks or unticks every supplier.
        function SetDatatable() {
            $('.SelAll input').off('click.selall').on('click.selall', function () {
                $('.chkboxClass input:enabled').prop('checked', this.checked);
            });
        }

        // Marks the clicked row of the search list and keeps its enquiry for Select.
        function GetSlno(row) {
            $(row).css('background', '#dac68d').siblings().css('background', '');
            $('#hidqueslno').val($(row).find('input[id*=hidqueslno]').val());
        }
             

</script>

</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server">
        </asp:ScriptManager>
        <div>
            <asp:UpdateProgress ID="divLoadMessage" runat="server" AssociatedUpdatePanelID="UpdatePanel1">
                <ProgressTemplate>
                      <div class="divNormalMessage" style="margin-top:7%;position: absolute;width: 88.2%;margin-left: 6%;">
                    Processing.. Please Wait...</div>
                </ProgressTemplate>
            </asp:UpdateProgress>
            <asp:UpdatePanel ID="UpdatePanel1" runat="server">
                <ContentTemplate>
                    <div id="divQuotationEnquiry" runat="server" style="width: 100%">
                        <input type="hidden" id="hidqueslno" runat="server" />
                        <div id="divQuEntry" runat="server" visible="true" style="height: 100%;">
                            <div class="divCategory RulledTable" style="width: 30%; height: 100%; position: relative; float: left; border: 1px solid #B5AEAE;">
                                <asp:Repeater ID="rptSupplier" runat="server">
                                    <HeaderTemplate>
                                        <div style="width: 100%; margin-top: 2px; margin-bottom: 2px;">
                                            <table class="data TableFont" style="width: 100%; background-color: white;">
                                                <thead>
                                                    <tr style="height: 20px; background-color: #566984; color: white; font-weight: bold;">
                                                        <td style="width: 92%; padding-left: 2px;">
                                                            &nbsp;&nbsp;PO Supplier
                                                        </td>
                                                        <td style="width: 8%;">
                                                            <asp:CheckBox ID="chkSelectAll" runat="server" CssClass="SelAll" Style="margin-right: 18px;" ToolTip="Select All" />
                                                    </td>
                                                </tr>
                                            </thead>
                                    </HeaderTemplate>
                                    <ItemTemplate>
                                        <tr id="trSup" runat="server">
                                            <td style="width: 10%;">
                                                <%#Container.DataItem("SUC_NAME")%>
                                                <input id="hdnSupCode" runat="server" type="hidden" value='<%#Container.DataItem("SU_CODE")%>' />
                                            </td>
                                            <td style="width: 2%;">
                                                <asp:CheckBox ID="chkRoWSelect" runat="server" class="chkboxClass" Style="margin-right: 18px;" />
                                            </td>
                                        </tr>
                                    </ItemTemplate>
                                    <FooterTemplate>
                                        </table>
                                    </FooterTemplate>
                                </asp:Repeater>
                                <div>
                                <div id="DataDiv" runat="server" class="LGShadow LGBorder">
                                    <table>
                                        <tr>
                                            <td style="width: 25%;">
                                                Enquiry No
                                            </td>
                                            <td style="width: 20%;">
                                                <input id="txtenqNo" runat="server" type="text" class="Mandatory FocusNxt" readonly="readonly"
                                                    style="width: 28%;" onfocus="this.select();" />
                                            </td>
                                            <td style="width: 10%;">
                                                Date
                                            </td>
                                            <td style="width: 28%;">
                                                <input id="txtEnqDate" runat="server" type="text" class="Mandatory FocusNxt" readonly="readonly"
                                                    style="width: 60%;" onfocus="this.select();" />
                                            </td>
                                        </tr>
                                        <tr>
                                            <td colspan="3">
                                                Remarks
                                            </td>
                                            <td>
                                                <textarea id="txtremarks" runat="server" class="Mandatory FocusNxt" style="width: 89.5%; height: 60px;" maxlength="1000"></textarea>
                                                </td>

                                            </tr>
                                        </table>
                                    </div>
                                    <div id="divitems" runat="server" class="bedshift_popup_lft LGBorder LGShadow" style="width: 100%; float: left; margin-top: 1%; height: 73% !important; overflow: auto;">
                                        <input type="hidden" id="hdnEditMode" runat="server" value="" />
                                        <asp:Repeater ID="RptItemEntry" runat="server">
                                        <HeaderTemplate>
                                            <table id="tbl" class="data TableFont" width="98%" style="background-color: white;">
                                                <tr style="height: 18px; background-color: #566984; color: white; font-weight: bold;">
                                                    <td style="width: 3%; padding-left: 5px; padding-top: 5px; padding-bottom: 5px;">
                                                    </td>
                                                    <td style="width: 25%;">
                                                        Item
                                                    </td>
                                                    <td style="width: 5%; text-align: right;">
                                                        Qty
                                                    </td>
                                                    <td style="width: 5%; padding-left: 2%;">
                                                        Type
                                                    </td>
                                                    <td style="width: 10%; padding-top: 8px; padding-left: 4px;">
                                                        Actions
                                                    </td>
                                                </tr>
                                        </HeaderTemplate>
                                            <ItemTemplate>
                                                <tr bgcolor="#f0efef" class="ItemClass">
                                                    <td style="width: 3%; padding-left: 5px; padding-top: 5px; padding-bottom: 5px;">
                                                        <%#Container.ItemIndex + 1%>
                                                    </td>
                                                    <td style="width: 25%;">
                                                        <%#Container.DataItem("ITC_DESC")%>
                                                        <input id="hiditcode" runat="server" type="hidden" value='<%#Container.DataItem("IT_CODE")%>' />
                                                        <input id="hiditem" runat="server" type="hidden" value='<%#Container.DataItem("ITC_DESC")%>' />
                                                    </td>
                                                    <td style="width: 5%; text-align: right;">
                                                        <%#FormatQty(Container.DataItem("Qty"))%>
                                                        <input id="hidqty" runat="server" type="hidden" value='<%#FormatQty(Container.DataItem("Qty"))%>' />
                                                    </td>
                                                    <td style="width: 5%; padding-left: 2%;">
                                                        <%#Container.DataItem("qtyType")%>
                                                        <input id="hidqtytype" runat="server" type="hidden" value='<%#Container.DataItem("qtyType")%>' />
                                                        <input id="hidpurtype" runat="server" type="hidden" value='<%#Container.DataItem("ITC_PURTYPE")%>' />
                                                    </td>


                                                    <td style="width: 4%; padding-top: 8px; padding-left: 4px;">
                                                        <asp:ImageButton ID="imgedit" runat="server" ImageUrl="../Img/Edit.png" Style="padding: 1px"
                                                            CommandName="EditRow" CssClass="NewButton" ToolTip="Edit Item" CommandArgument='<%#Container.ItemIndex + 1%>' />
                                                        <asp:ImageButton ID="imgDelete" runat="server" title="Clear" Style="padding: 1px; cursor: pointer;"
                                                            CssClass="NewButton" ImageUrl="../Img/Clear.png" ToolTip="Delete Row" CommandName="DeleteRow" CommandArgument='<%#Container.ItemIndex + 1%>' />
                                                        <input id="hidItemSlno" runat="server" type="hidden" value='<%#Container.ItemIndex + 1%>' />
                                                    </td>
                                                </tr>
                                            </ItemTemplate>
                                            <FooterTemplate>
                                                <tr bgcolor="#f0efef" id="lstrow" runat="server">
                                                    <td style="width: 3%">
                                                    </td>
                                                    <td style="width: 25%;">
                                                        <input type="text" id="txtitem" runat="server" style="width: 97%;" class="Mandatory"
                                                            autocomplete="off" onfocus="this.select();" />
                                                        <input type="hidden" id="hiditcode" runat="server" />
                                                    </td>
                                                    <td style="width: 5%; text-align: right;">
                                                        <input type="text" id="txtqty" runat="server" onkeypress="return numOnly(event);"
                                                            maxlength="15" style="width: 85%; text-align: right;" class="Mandatory" autocomplete="off"
                                                            tabindex="0" onfocus="this.select();" />
                                                    </td>
                                                    <td style="padding-left: 2%;">
                                                        <select id="cmbQtyType" runat="server" style="width: 75%;" class="Mandatory"
                                                            DataSource='<%# New ListItem() {New ListItem("No", "N"), New ListItem("Box", "B"), New ListItem("Pack", "P")} %>' DataTextField="Text" DataValueField="Value">
                                                            <option value="N">No</option>
                                                            <option value="B">Box</option>
                                                            <option value="P">Pack</option>
                                                        </select>
                                                    </td>
                                                    <td style="width: 4%; padding-top: 8px; padding-left: 4px;">
                                                        <asp:ImageButton runat="server" ImageUrl="../Img/OK.png" Style="padding: 1px" CommandName="AddRow"
                                                            CssClass="NewButton" ID="imgAdd" ToolTip="Add Item" />
                                                        <asp:ImageButton runat="server" ImageUrl="../Img/Clear.png" Style="padding: 1px" CommandName="Clear"
                                                            CssClass="NewButton" ID="imgbtnclear" ToolTip="Clear" />
                                                        <input type="hidden" id="hidItemSlno" runat="server" />
                                                    </td>
                                                </tr>
                                                </table>
                                            </FooterTemplate>
                                        </asp:Repeater>
                                    </div>
                                </div>

                                <div style="margin-top: 4px; background-color: #ccc; height: 19px; padding: 20px; text-align: right;">
                                    <asp:Button ID="btnNew" runat="server" CssClass="NewButton EditClass"
                                        Text=" New " ToolTip="New" Style="padding: 5px; height: 30px; width: 100px;" />
                                    <asp:Button ID="btnView" runat="server" CssClass="NewButton EditClass"
                                        Text=" View " ToolTip="View" Style="padding: 5px; height: 30px; width: 100px;" />
                                    <asp:Button ID="btnSave" runat="server" CssClass="NewButton EditClass"
                                        Text=" Save " ToolTip="Save" Style="padding: 5px; height: 30px; width: 100px;" />
                                    <asp:Button ID="btnEnqCancel" runat="server" CssClass="NewButton EditClass"
                                        Enabled="false" Text=" Cancel " ToolTip="Cancel" Style="padding: 5px; height: 30px; width: 100px;" />
                                    <asp:Button ID="btnPrint" runat="server" CssClass="NewButton EditClass"
                                        Enabled="false" Text=" Print " ToolTip="Print" Style="padding: 5px; height: 30px; width: 100px;" />
                                    <asp:Button ID="btnCancel" runat="server" CssClass="NewButton"
                                        Text=" Close" ToolTip="Close" Style="margin-right: 5px; width: 100px; height: 30px;" />
                                </div>
                            </div>
                        </div>

                        <div id="divViewPrevious" runat="server" visible="false" style="height: 100%;">
                            <div style="width: 100%;">
                                <div>
                                    <asp:TextBox ID="txtEnquiryNo" runat="server" Style="width: 7%;"></asp:TextBox>
                                    <div style="font-size: 12px !important; padding-left: 1%;" class="hdrmsg">
                                        Enquiry Date
                                    </div>
                                    <input id="txtFrmDate" runat="server" type="text" onclick="javascript: NewCal('txtFrmDate', 'ddmmyyyy')"
                                        style="width: 7%;" readonly="readonly" />
                                    <div id="hdrmsg" style="font-size: 12px !important;" class="hdrmsg">
                                        Supplier
                                    </div>
                                    <input id="txtSupplierName" runat="server" autofocus="" autocomplete="Off" style="width: 20%;"
                                        class="divDicEnable" placeholder="Supplier" type="text" />
                                    <input type="hidden" id="hidSupplierName" runat="server" />
                                    <input type="hidden" id="hidSupplierCode" runat="server" />

                                    <input type="button" id="QuotSearch" runat="server" value="Search" class="NewButton" />


                                </div>
                            </div>
                            <div class="LGBorder" style="color: Black; width: 99.4%; margin-top: 5px; min-height: 475px;">
                                <div id="DivQuotaions" runat="server" style="height: 455px; width: 98%; margin-left: 1%; overflow: auto;">

                                    <div class="spacerdiv">
                                    </div>
                                    <asp:Repeater ID="RptSearch" runat="server">
                                        <HeaderTemplate>
                                            <table class="TableData FixedHeader" style="width: 99.8%; margin-bottom: 3px;">
                                                <thead>
                                                    <tr class="DataTableHead HeaderFooterColor" style="height: 22px">
                                                        <th style="width: 3%;">
                                                            Sl.
                                                        </th>
                                                        <th style="width: 5%;">
                                                            EnqNo
                                                        </th>
                                                        <th style="width: 5%;">
                                                            Date
                                                        </th>
                                                        <th style="width: 20%;">
                                                            Supplier
                                                        </th>
                                                        <th style="width: 30%;">
                                                            Remarks
                                                        </th>
                                                        <th style="width: 5%;">
                                                            Status
                                                        </th>
                                                    </tr>
                                                </thead>
                                        </HeaderTemplate>
                                        <ItemTemplate>
                                            <tr class="TableData" onclick="GetSlno(this);">
                                                <td style="width: 3%; padding: 5px;">
                                                    <%#Container.ItemIndex + 1%>
                                                </td>
                                                <td style="width: 5%;">
                                                    <%#Container.DataItem("QE_NO")%>
                                                    <input id="hidqueslno" runat="server" type="hidden" value='<%#Container.DataItem("QEC_SLNO")%>' />
                                                </td>
                                                <td style="width: 5%;">
                                                    <%#Container.DataItem("QED_DATE")%>
                                                </td>
                                                <td style="width: 20%; padding-left: 2%;">
                                                    <%#Container.DataItem("SUC_NAME")%>
                                                    <input id="hidqtytype" runat="server" type="hidden" value='<%#Container.DataItem("SU_CODE")%>' />
                                                </td>

                                                <td style="width: 30%; padding-left: 2%;" title="<%#Container.DataItem("QEC_REMARKS")%>">
                                                        <%#IIf(IsDBNull(Container.DataItem("QEC_REMARKS")), "", TrimString(Container.DataItem("QEC_REMARKS"), 100) & "...")%>
                                                      
                                                </td>
                                                <td style="width: 5%; padding-top: 5px; padding-bottom: 5px; text-align: center;">
                                                    <div title='Cancelled Quotation Enquiry' <%#If(Container.DataItem("QEC_CANCEL") = "Y", "", "style='display:none;'")%>
                                                        class="LGShadow Cancel" style="width: 25%;">
                                                        CN
                                                    </div>
                                                </td>
                                            </tr>
                                        </ItemTemplate>
                                        <FooterTemplate>
                                            </table>
                                        </FooterTemplate>
                                    </asp:Repeater>

                                </div>
                                <div style="margin-top: 4px; background-color: #ccc; height: 19px; padding: 20px; text-align: right;">
                                    <asp:Button ID="btnSelect" runat="server" CssClass="NewButton"
                                        Text=" Select" ToolTip="Select" Style="margin-right: 5px; width: 100px; height: 30px;" />
                                    <asp:Button ID="btnclose" runat="server" CssClass="NewButton"
                                        Text=" Close" ToolTip="Close" Style="margin-right: 5px; width: 100px; height: 30px;" />
                                </div>
                            </div>
                        </div>
                    </div>
                    <div class="cssNoContent" id="infodiv" style="margin-top: 59px; display: none">
                        No Data Found !
                    </div>

                     <div id="DivReasonDialog" runat="server" visible="false" class="LGShadow LGBorder" style="width: 32%; position: absolute; margin-top: -33%; margin-left: 33%; color: black; box-shadow: 19px 17px 10px -4px rgba(204, 204, 204, 0.99);">
                        <div id="Div3" style="position: absolute; top: 0px; right: 0px; width: 26px; height: 35px; border-bottom-color: white; border-bottom-width: 1px; background-color: rgb(211, 71, 27); z-index: 21;">
                            <asp:ImageButton ID="btnResonDialogClose" runat="server"
                            Style="width: 18px; height: 26px;" ImageUrl="../Img/whiteclose.png" />
                            </div>
                      <table style="width: 100%; margin-top: 25px;" class="FormLayout">
                             
                            <tr>
                                <td style="width: 100%;" colspan="4">
                                    <textarea id="txtReason" runat="server" class="Mandatory" style="width: 100%;" maxlength="50"></textarea>
                                </td>
                            </tr>
                            <tr>

                                <td colspan="4" style="text-align: center;">
                                 <input type="button" id="BtnSaveEdit" style="width: 14%;" runat="server" value="Save" class="NewButton" />
                                    <input type="button" id="btncancelEnq" runat="server" visible="false" style="width: 14%;" value="Cancel" class="NewButton" />
                                </td>
                            </tr>
                        </table>
                    </div>
                </ContentTemplate>
            </asp:UpdatePanel>
        </div>

    </form>
</body>
</html>
