<%@ Page Language="VB" AutoEventWireup="false" EnableEventValidation="false" CodeFile="OutletMonthlyIssueLimit.aspx.vb"
    Inherits="OutletMonthlyIssueLimit" %>

<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../css/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <link href="../css/NSStyle.css" rel="stylesheet" type="text/css" />
     <link href="css/CommonStyles.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet"
        type="text/css" />
        <link href="../CSS/Store.css" rel="stylesheet" type="text/css" />
    <script src="OutletMonthlyIssueLimit.js" type="text/javascript"></script>
    <title></title>
    <style type="text/css">
        @keyframes colours
        {
            0%
            {
                background-color: green;
            }
            50%
            {
                background-color: transparent;
            }
            100%
            {
                background-color: green;
            }
        }
        .blink
        {
            animation-name: colours;
            animation-duration: 3s;
            animation-iteration-count: infinite;
            animation-direction: normal;
            animation-timing-function: ease-out;
        }
    </style>
</head>
<body>


    <form id="form1" runat="server">
    <asp:ScriptManager ID="Scriptmanager1" runat="server" />
          <div id="titile" runat="server" class="TitleDisplay">
            Outlet Monthly Issue Limit
          
        </div>
        <asp:UpdatePanel ID="upd1" runat="server">
            <ContentTemplate>
               <div id="SummaryDiv" style="padding: 0px; width: 100%;overflow:auto; box-sizing:border-box;padding:3px; ">
        
                <!--Top Header-->
                <div id="divHead" runat="server" class="LGBorder" style="top: 0px; left: 0px;
                    background-color:rgb(221,221,221); width: 100%; padding-left: 0px; padding-right: 0px;
                    padding-top: 5px; text-align: Left; height: 32px;">
                    <font style="color: black; font-size: 14px; line-height: normal; padding-left: 10px;
                        font-weight: bold;">Monthly Issue Limit</font>
                </div>
                    <table width="100%" style="table-layout: fixed;">
                        <tr style="padding: 5px;">
                            <td style="width: 10%;">
                                <div align="left">
                                    <font class="FontStyle">Item:</font>
                                </div>
                            </td>
                            <td style="width: 65%;">
                                <input type="text" class="Mandatory" id="txtItem" runat="server" style="width: 99%;" />
                                <input type="hidden" id="hdnItemcode" runat="server" />
                            </td>
                            <td style="width: 20%;">
                                <asp:Button CssClass="NewButton" ID="btnLoad" runat="server" Text="Load" />
                            </td>
                        </tr>
                    </table>
                </div>
                <!--Grid-->
                <div id="div_medIssueList" runat="server" class="LGBorder" style="width: 100%; box-sizing:border-box;
                    float: left;  height: 85.5%; padding: 7px; overflow:hidden;">
                    <!--using the grid-->
                    <asp:GridView CssClass="CommonTable" ID="rptIssueLimit" DataKeyNames="SLNO" runat="server"
                        AutoGenerateColumns="False" ShowFooter="true" GridLines="none"
                        OnRowEditing="rptissuelimit_rowediting" OnRowCancelingEdit="rptIssueLimit_RowCancelingEdit">
                        <Columns>
                            <asp:TemplateField HeaderText="SL#">
                                <ItemTemplate>
                                    
                                    <asp:Label ID="lblID" runat="server" Text='<%#Convert.ToString(Eval("SLNO"))%>' />
                                </ItemTemplate>
                                <FooterTemplate>
                                    
                                </FooterTemplate>
                                <ItemStyle />
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="Outlet">
                                <ItemTemplate>
                                    <asp:Label ID="lblOutlet" runat="server" Text='<%#Convert.ToString(Eval("OU_DESC"))%>' />
                                    <input type="hidden" id="hdnOutletCode" runat="server" value='<%#Convert.ToString(Eval("OU_CODE"))%>' />
                                    <input type="hidden" id="hdnGrdMode" runat="server" value='<%# If(Not IsDBNull(Eval("Delete")) AndAlso Eval("Delete") = True, "DeleteRow", If(Not IsDBNull(Eval("SaveNew")) AndAlso Eval("SaveNew") = True, "SaveNew", If(Not IsDBNull(Eval("Update")) AndAlso Eval("Update") = True, "Update", "")))%>' />
                                </ItemTemplate>
                                <EditItemTemplate>
                                    <asp:TextBox ID="txtOutlet" CssClass="Mandatory" ReadOnly="true" runat="server" Text='<%#Convert.ToString(Eval("OU_DESC"))%>' />
                                    <input type="hidden" id="hdnOutletCode" runat="server" value='<%#Convert.ToString(Eval("OU_CODE"))%>' />
                                </EditItemTemplate>
                                <FooterTemplate>
                                    <asp:TextBox ID="txtOutletFoot" CssClass="Mandatory" runat="server"  />
                                    <input type="hidden" id="hdnOutletFoot" runat="server"  />
                                </FooterTemplate>
                                <ItemStyle HorizontalAlign="Left" />
                                <HeaderStyle HorizontalAlign="Left" />
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="JAN">
                                <ItemTemplate>
                                    <asp:Label ID="lblJan" runat="server" Text='<%#Convert.ToString(Eval("OLN_JAN"))%>' />
                                </ItemTemplate>
                                <EditItemTemplate>
                                    <asp:TextBox ID="txtJan" CssClass="Mandatory csswidth" Width="5em"  runat="server" Text='<%#Convert.ToString(Eval("OLN_JAN"))%>' onkeypress="return numOnly(event);" MaxLength="9" />
                                </EditItemTemplate>
                                <FooterTemplate>
                                    <asp:TextBox ID="txtJanFoot" CssClass="Mandatory csswidth" Width="5em"  runat="server"  onkeypress="return numOnly(event);" MaxLength="9" />
                                </FooterTemplate>
                                <ItemStyle HorizontalAlign="Right" />
                                <HeaderStyle HorizontalAlign="Right" />
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="FEB">
                                <ItemTemplate>
                                    <asp:Label ID="lblFeb" runat="server" Text='<%#Convert.ToString(Eval("OLN_FEB"))%>' />
                                </ItemTemplate>
                                <EditItemTemplate>
                                    <asp:TextBox ID="txtFeb" CssClass="Mandatory csswidth"  width="5em" runat="server" Text='<%#Convert.ToString(Eval("OLN_FEB"))%>' onkeypress="return numOnly(event);" MaxLength="9" />
                                </EditItemTemplate>
                                <FooterTemplate>
                                    <asp:TextBox ID="txtFebFoot" CssClass="Mandatory csswidth"  width="5em"  runat="server"  onkeypress="return numOnly(event);" MaxLength="9" />
                                </FooterTemplate>
                                <ItemStyle HorizontalAlign="Right" />
                                <HeaderStyle HorizontalAlign="Right" />
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="MAR">
                                <ItemTemplate>
                                    <asp:Label ID="lblMar" runat="server" Text='<%#Convert.ToString(Eval("OLN_MAR"))%>' />
                                </ItemTemplate>
                                <EditItemTemplate>
                                    <asp:TextBox ID="txtMar" CssClass="Mandatory csswidth"  width="5em" runat="server" Text='<%#Convert.ToString(Eval("OLN_MAR"))%>' onkeypress="return numOnly(event);" MaxLength="9" />
                                </EditItemTemplate>
                                <FooterTemplate>
                                    <asp:TextBox ID="txtMarFoot" CssClass="Mandatory csswidth"  width="5em"  runat="server"  onkeypress="return numOnly(event);" MaxLength="9" />
                                </FooterTemplate>
                                <ItemStyle HorizontalAlign="Right" />
                                <HeaderStyle HorizontalAlign="Right" />
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="APR">
                                <ItemTemplate>
                                    <asp:Label ID="lblApr" runat="server" Text='<%#Convert.ToString(Eval("OLN_APR"))%>' />
                                </ItemTemplate>
                                <EditItemTemplate>
                                    <asp:TextBox ID="txtApr" CssClass="Mandatory csswidth"  width="5em" runat="server" Text='<%#Convert.ToString(Eval("OLN_APR"))%>' onkeypress="return numOnly(event);" MaxLength="9" />
                                </EditItemTemplate>
                                <FooterTemplate>
                                    <asp:TextBox ID="txtAprFoot" CssClass="Mandatory csswidth"  width="5em"  runat="server"  onkeypress="return numOnly(event);" MaxLength="9" />
                                </FooterTemplate>
                                <ItemStyle HorizontalAlign="Right" />
                                <HeaderStyle HorizontalAlign="Right" />
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="MAY">
                                <ItemTemplate>
                                    <asp:Label ID="lblMay" runat="server" Text='<%#Convert.ToString(Eval("OLN_MAY"))%>' />
                                </ItemTemplate>
                                <EditItemTemplate>
                                    <asp:TextBox ID="txtMay" CssClass="Mandatory csswidth"  width="5em" runat="server" Text='<%#Convert.ToString(Eval("OLN_MAY"))%>' onkeypress="return numOnly(event);" MaxLength="9" />
                                </EditItemTemplate>
                                <FooterTemplate>
                                    <asp:TextBox ID="txtMayFoot" CssClass="Mandatory csswidth"  width="5em"  runat="server"  onkeypress="return numOnly(event);" MaxLength="9" />
                                </FooterTemplate>
                                <ItemStyle HorizontalAlign="Right" />
                                <HeaderStyle HorizontalAlign="Right" />
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="JUN">
                                <ItemTemplate>
                                    <asp:Label ID="lblJun" runat="server" Text='<%#Convert.ToString(Eval("OLN_JUN"))%>' />
                                </ItemTemplate>
                                <EditItemTemplate>
                                    <asp:TextBox ID="txtJun" CssClass="Mandatory csswidth"  width="5em" runat="server" Text='<%#Convert.ToString(Eval("OLN_JUN"))%>' onkeypress="return numOnly(event);" MaxLength="9" />
                                </EditItemTemplate>
                                <FooterTemplate>
                                    <asp:TextBox ID="txtJunFoot" CssClass="Mandatory csswidth"  width="5em"  runat="server"  onkeypress="return numOnly(event);" MaxLength="9" />
                                </FooterTemplate>
                                <ItemStyle HorizontalAlign="Right" />
                                <HeaderStyle HorizontalAlign="Right" />
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="JUL">
                                <ItemTemplate>
                                    <asp:Label ID="lblJul" runat="server" Text='<%#Convert.ToString(Eval("OLN_JUL"))%>' />
                                </ItemTemplate>
                                <EditItemTemplate>
                                    <asp:TextBox ID="txtJul" CssClass="Mandatory csswidth"  width="5em" runat="server" Text='<%#Convert.ToString(Eval("OLN_JUL"))%>' onkeypress="return numOnly(event);" MaxLength="9" />
                                </EditItemTemplate>
                                <FooterTemplate>
                                    <asp:TextBox ID="txtJulFoot" CssClass="Mandatory csswidth"  width="5em"  runat="server"  onkeypress="return numOnly(event);" MaxLength="9" />
                                </FooterTemplate>
                                <ItemStyle HorizontalAlign="Right" />
                                <HeaderStyle HorizontalAlign="Right" />
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="AUG">
                                <ItemTemplate>
                                    <asp:Label ID="lblAug" runat="server" Text='<%#Convert.ToString(Eval("OLN_AUG"))%>' />
                                </ItemTemplate>
                                <EditItemTemplate>
                                    <asp:TextBox ID="txtAug" CssClass="Mandatory csswidth" width="5em" runat="server" Text='<%#Convert.ToString(Eval("OLN_AUG"))%>' onkeypress="return numOnly(event);" MaxLength="9" />
                                </EditItemTemplate>
                                <FooterTemplate>
                                    <asp:TextBox ID="txtAugFoot" CssClass="Mandatory csswidth" width="5em"  runat="server"  onkeypress="return numOnly(event);" MaxLength="9" />
                                </FooterTemplate>
                                <ItemStyle HorizontalAlign="Right" />
                                <HeaderStyle HorizontalAlign="Right" />
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="SEP">
                                <ItemTemplate>
                                    <asp:Label ID="lblSep" runat="server" Text='<%#Convert.ToString(Eval("OLN_SEP"))%>' />
                                </ItemTemplate>
                                <EditItemTemplate>
                                    <asp:TextBox ID="txtSep" CssClass="Mandatory csswidth" width="5em" runat="server" Text='<%#Convert.ToString(Eval("OLN_SEP"))%>' onkeypress="return numOnly(event);" MaxLength="9" />
                                </EditItemTemplate>
                                <FooterTemplate>
                                    <asp:TextBox ID="txtSepFoot" CssClass="Mandatory csswidth" width="5em"  runat="server"  onkeypress="return numOnly(event);" MaxLength="9" />
                                </FooterTemplate>
                                <ItemStyle HorizontalAlign="Right" />
                                <HeaderStyle HorizontalAlign="Right" />
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="OCT">
                                <ItemTemplate>
                                    <asp:Label ID="lblOct" runat="server" Text='<%#Convert.ToString(Eval("OLN_OCT"))%>' />
                                </ItemTemplate>
                                <EditItemTemplate>
                                    <asp:TextBox ID="txtOct" CssClass="Mandatory csswidth" width="5em" runat="server" Text='<%#Convert.ToString(Eval("OLN_OCT"))%>' onkeypress="return numOnly(event);" MaxLength="9" />
                                </EditItemTemplate>
                                <FooterTemplate>
                                    <asp:TextBox ID="txtOctFoot" CssClass="Mandatory csswidth"  width="5em"  runat="server"  onkeypress="return numOnly(event);" MaxLength="9" />
                                </FooterTemplate>
                                <ItemStyle HorizontalAlign="Right" />
                                <HeaderStyle HorizontalAlign="Right" />
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="NOV">
                                <ItemTemplate>
                                    <asp:Label ID="lblNov" runat="server" Text='<%#Convert.ToString(Eval("OLN_NOV"))%>' />
                                </ItemTemplate>
                                <EditItemTemplate>
                                    <asp:TextBox ID="txtNov" CssClass="Mandatory csswidth"  width="5em" runat="server" Text='<%#Convert.ToString(Eval("OLN_NOV"))%>' onkeypress="return numOnly(event);" MaxLength="9" />
                                </EditItemTemplate>
                                <FooterTemplate>
                                    <asp:TextBox ID="txtNovFoot" CssClass="Mandatory csswidth"  width="5em"  runat="server"  onkeypress="return numOnly(event);" MaxLength="9" />
                                </FooterTemplate>
                                <ItemStyle HorizontalAlign="Right" />
                                <HeaderStyle HorizontalAlign="Right" />
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="DEC">
                                <ItemTemplate>
                                    <asp:Label ID="lblDec" runat="server" Text='<%#Convert.ToString(Eval("OLN_DEC"))%>' />
                                    <input type="hidden" id="hdnItemCodetbl" runat="server" value='<%#Convert.ToString(Eval("IT_CODE"))%>' />
                                    <input type="hidden" id="hdnMhCode" runat="server" value='<%#Convert.ToString(Eval("MH_CODE"))%>' />
                                    
                                    <input type="hidden" id="hdnYear" runat="server" value='<%#New GenFunction().GetDateString(Eval("OLN_YEAR"), "dd/MM/yyyy")%>' />
                                </ItemTemplate>
                                <EditItemTemplate>
                                    <asp:TextBox ID="txtDec" CssClass="Mandatory csswidth"  width="5em" runat="server" Text='<%#Convert.ToString(Eval("OLN_DEC"))%>' onkeypress="return numOnly(event);" MaxLength="9" />
                                    
                                    <input type="hidden" id="hdnItemCodetbl" runat="server" value='<%#Convert.ToString(Eval("IT_CODE"))%>' />
                                    <input type="hidden" id="hdnMhCode" runat="server" value='<%#Convert.ToString(Eval("MH_CODE"))%>' />
                                    
                                    <input type="hidden" id="hdnYear" runat="server" value='<%#New GenFunction().GetDateString(Eval("OLN_YEAR"), "dd/MM/yyyy")%>' />
                                </EditItemTemplate>
                                <FooterTemplate>
                                    <asp:TextBox ID="txtDecFoot" CssClass="Mandatory csswidth"  width="5em"  runat="server"  onkeypress="return numOnly(event);" MaxLength="9" />
                                </FooterTemplate>
                                <ItemStyle HorizontalAlign="Right" />
                                <HeaderStyle HorizontalAlign="Right" />
                            </asp:TemplateField>
                            <asp:TemplateField>
                                <ItemTemplate>
                                    <table>
                                        <tr>
                                            <td>
                                                
                                                <asp:ImageButton ID="btn_Edit" runat="server" CssClass="NewButton" Style="height: 15px;"
                                                    CommandName="EditNew" CommandArgument='<%#Convert.ToString(Eval("SLNO"))%>' CausesValidation="false"
                                                    ImageUrl="../img/edit.png" ToolTip="edit item" />
                                            </td>
                                            <td>
                                                
                                                <asp:ImageButton ID="btn_Del" runat="server" CssClass="NewButton" Style="height: 15px;"
                                                    title="Clear" ImageUrl="../Img/Clear.png" ToolTip="Delete Row" CommandName="Delete" />
                                            </td>
                                        </tr>
                                    </table>
                                </ItemTemplate>
                                <EditItemTemplate>
                                    <table>
                                        <tr>
                                            <td>
                                                
                                                <asp:ImageButton ID="btn_Update" runat="server" CssClass="NewButton" Style=" height: 15px;"
                                                    ImageUrl="../Img/OK.png" ToolTip="Update" CommandName="Update" />
                                            </td>
                                            <td>
                                                
                                                <asp:ImageButton ID="btn_Cancel" runat="server" CssClass="NewButton" Style="height: 15px;"
                                                    ImageUrl="../Img/Clear.png" ToolTip="Clear" CommandName="Cancel" />
                                            </td>
                                        </tr>
                                    </table>
                                </EditItemTemplate>
                                <FooterTemplate>
                                    <table>
                                        <tr>
                                            <td colspan="2">
                                                
                                                <asp:ImageButton ID="btn_Add" runat="server" Style="" CommandName="Add" CommandArgument='<%#Convert.ToString(Eval("SLNO"))%>'
                                                    CssClass="NewButton" ImageUrl="../Img/OK.png" ToolTip="Add Item" />
                                            </td>
                                        </tr>
                                    </table>
                                </FooterTemplate>
                            </asp:TemplateField>
                        </Columns>
                    </asp:GridView>
                </div>
                <!--Footer-->
                <div style="box-sizing:border-box;padding-top:9px; width: 100%; height: 30px; float: left; line-height: 0px;
                    padding-left: 7px;">
                    <p style="text-align: right">
                        <asp:Button ID="btSave" runat="server" Style="width: 100px; height: 30px;" CssClass="NewButton btnStyle"
                            Text=" Save[Alt+S]" AccessKey="s" ToolTip="Save" />
                         <asp:Button ID="btClose" runat="server"  AccessKey="o" Style="width: 100px; height: 30px;"
                            CssClass="NewButton btnStyle" Text="Close[Alt+O]" ToolTip="" />                 
                </div>
                <!--Query String Parameter-->
                <input type="hidden" id="hdnCounter" runat="server" />
                <input type="hidden" id="hdnHocode" runat="server" />
                <input type="hidden" id="hdnUsercode" runat="server" />
                <input type="hidden" id="hdnEditmode" runat="server" />
                <input type="hidden" id="hdnEditSlno" runat="server" />
                <div id="divErrorMessage">
                </div>
         
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
