<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="home.aspx.vb" Inherits="OP_home" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Patient</title>
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="lblMessage" runat="server"></asp:Label>
        <asp:Repeater ID="rptPatient" runat="server">
            <ItemTemplate>
                <table>
                    <tr><td rowspan="5"><img src='<%# IIf(Eval("PtPhoto").ToString() = "", "../Img/nophoto.png", Eval("Photo") & "/" & Eval("PtPhoto"))%>' alt="" style="width: 80px;" /></td>
                        <td class="TblSecHeader">UHID</td><td><%# Eval("PT_NO")%></td></tr>
                    <tr><td class="TblSecHeader">Service No</td><td><%# Eval("PTC_SERVNO")%></td></tr>
                    <tr><td class="TblSecHeader">Patient Name</td><td><%# Eval("SAC_ALIAS").ToString().Replace(".", "") & ". " & Eval("PTC_PTNAME")%></td></tr>
                    <tr><td class="TblSecHeader">Gender</td><td><%# Eval("Sex")%></td></tr>
                    <tr><td class="TblSecHeader">Reg.Date</td><td><%# Eval("PTD_DATE", "{0:dd/MM/yyyy}")%></td></tr>
                </table>
            </ItemTemplate>
        </asp:Repeater>
    </form>
</body>
</html>
