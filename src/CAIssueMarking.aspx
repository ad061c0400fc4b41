<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="CAIssueMarking.aspx.vb" Inherits="Casualty_CAIssueMarking" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Issue Marking</title>
    <script src="node_modules/jquery/dist/jquery.min.js"></script>
    <script>
        function scrolltbl() {
            $('.grid').css({ 'max-height': '250px', 'overflow-y': 'auto' });
        }
        function ShowSuccess(message) {
            alert(message);
        }
        function ShowError(title, message) {
            alert(title + ': ' + message);
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:UpdateProgress ID="updateProgress1" runat="server" AssociatedUpdatePanelID="UpdatePanel1">
            <ProgressTemplate>Please wait...</ProgressTemplate>
        </asp:UpdateProgress>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <div class="grid">
                    <table>
                        <tr><th></th><th>Issue No</th><th>Issue Date</th></tr>
                        <asp:Repeater ID="rptIssuedMast" runat="server">
                            <ItemTemplate>
                                <tr>
                                    <td><input type="checkbox" id="rptCheckmark" runat="server" />
                                        <input type="hidden" id="hidSislno" runat="server" value='<%# Eval("sislno") %>' /></td>
                                    <td><%# Eval("issueno") %></td>
                                    <td><%# Eval("issuedate", "{0:dd/MM/yyyy}") %></td>
                                </tr>
                            </ItemTemplate>
                        </asp:Repeater>
                    </table>
                </div>
                <asp:Button ID="btnLoadDetls" runat="server" Text="Load" />
                <div class="grid">
                    <table>
                        <tr><th>Sl No</th><th>Item</th><th>Quantity</th></tr>
                        <asp:Repeater ID="rptrIssueDetl" runat="server">
                            <ItemTemplate>
                                <tr><td><%# Eval("sislno") %></td><td><%# Eval("item") %></td><td><%# Eval("qty") %></td></tr>
                            </ItemTemplate>
                        </asp:Repeater>
                    </table>
                </div>
                <input type="hidden" id="hidMasterSlno" runat="server" />
                <asp:Button ID="btSave" runat="server" Text="Save" />
                <asp:Button ID="btClose" runat="server" Text="Close" OnClientClick="window.close(); return false;" />
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
