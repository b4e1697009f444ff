<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="ServiceNumberWiseSearch.aspx.vb" Inherits="OP_ServiceNumberWiseSearch" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta content="width=device-width, initial-scale=1.0, maximum-scale=1.0, user-scalable=0"
        name="viewport" />
    <title>Service Number Wise Search</title>
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../css/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet"
        type="text/css" />
    <link href="../CSS/jquery-DT-pagination.css" rel="stylesheet" type="text/css" />
    <script src="../node_modules/jquery/dist/jquery.min.js" type="text/javascript"></script>
    <script src="../node_modules/jquery-ui/dist/jquery-ui.min.js" type="text/javascript"></script>
    <script src="../node_modules/chosen-js/chosen.jquery.min.js" type="text/javascript"></script>
    <script src="../node_modules/datatables.net/js/dataTables.min.js" type="text/javascript"></script>
    <script src="../js/Common.js" type="text/javascript"></script>
<script type="text/javascript">

    
    $(document).ready(function () {
        $(".NewButton").button();
        window.resizeTo(innerWidth, innerHeight)
        $(function () {
            // attach a keydown handler to the document
            $(document).keydown(function (e) {
                // check for the F12 key pressed
                if (e.keyCode == 123) {
                    // Prevent the default action
                    e.preventDefault();
                    alert('hi');
                }
            });
        });

        $(document).on("click", ".PInfoTd", function () {

            var strptNo = $(this).find('.PLink').attr('data-ptno');

            var sUrl = 'home.aspx?Page=Patient&CONTEXT=Edit&PtNo=' + strptNo + "&DoCode=<%= HttpUtility.JavaScriptStringEncode(Request("DoCode"))%>";
            doModal(sUrl);

        });

        $('.chosen-select').chosen();
    });
    
</script>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server">
    </asp:ScriptManager>
    <div>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
               
                <table style="width:100%">
                <tr>
                        <td style="width:20%">
                            <asp:Panel runat="server" DefaultButton="btnSearch">
                                <b>Service#</b>
                                <input id="hdnservno" type="hidden" runat="server" />
                       
                                <asp:TextBox ID="txtserviceno" runat="server" Width="140px" ></asp:TextBox>
                                    <asp:Button ID="btnSearch" runat="server" style="display:none" />
                                    </asp:Panel>
                            </td>
                            <td style="width:10%"></td>
                              <td>
                     <asp:Label ID="Label1" runat="server" Text="From Starting"></asp:Label>                
                  <asp:CheckBox ID="chkstart" runat="server" Checked="True" />
                </td>
                              <td style="width:10%"></td>
                              <td>
                <td>
                 <input id="btnshow" type="button"  accesskey="H" value="Show [Alt+H]" class="NewButton" runat="server" style="padding:4px;" />
                </td>
                                   <td>
                 <input id="btnClear" type="button"  accesskey="C" value="Clear [Alt+C]" class="NewButton" runat="server" style="padding:4px;" />
                </td>
                        
                    </tr>
                     <tr>
                    <td colspan="3">
                     <asp:Repeater ID="rptserviceno" runat="server">
                                <HeaderTemplate>
                                    <div class="Patientstable BPatientstop">
                                        <div class="PatientDisH">
                                            <table cellspacing="0" rules="all" border="1" style="border-collapse: collapse;"
                                                id="gvDetails">
                                                <tr class="TblSecHeader">
                                                    <td>
                                                       Service No
                                                    </td>
                                                    <td >
                                                        UHID
                                                    </td>
                                                    <td>
                                                       Reg.Date
                                                    </td>
                                                    <td>
                                                        Photo
                                                    </td>
                                                    <td>
                                                       Patient Name
                                                    </td>
                                                    <td>
                                                        Gender
                                                    </td>
                                                
                                                    
                                                </tr>
                                              
                                </HeaderTemplate>
                                <ItemTemplate>
                            <tr class="Selectedrow">
                                <td style="width: 10%;">
                                    <%# Container.DataItem("PTC_SERVNO")%>
                                </td>
                                <td style="width: 10%;">
                                    <%# Container.DataItem("PT_NO")%>
                                </td>
                                <td style="width: 10%;">
                                  <asp:Label ID="lblipddate" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "PTD_DATE", "{0:dd/MM/yyyy}")%>'></asp:Label>                          
                                </td>
                                <td style="width: 10%;" class="PInfoTd">
                                    <img id="imgPatient" class="PLink" style="width: 20px;" src='<%# IIf(Eval("PtPhoto").ToString() = "", "../Img/nophoto.png", Eval("Photo") & "/" & Eval("PtPhoto"))%>'
                                        data-ptno='<%#Eval("PT_NO")%>' alt="" />
                                </td>
                                <td style="width: 10%;">
                                    <%# Container.DataItem("SAC_ALIAS").ToString().Replace(".", "") & ". " & Container.DataItem("PTC_PTNAME")%>
                                </td>
                                <td style="width: 10%;">
                                    <%# Container.DataItem("Sex")%>
                                </td>
                            </tr>
                        </ItemTemplate>
                                <FooterTemplate>
                          </table>
                        </FooterTemplate>
                            </asp:Repeater>
                        </div>
                        </div>
                              
                    </td>
                    </tr>

                </table>
            </ContentTemplate>
        </asp:UpdatePanel>

</div>


    </form>
</body>
</html>
