<%@ Page AutoEventWireup="false" Inherits="CydeTec_User_Step2" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>
<%@ Register Src="~/UserControls/GenericPopup.ascx" TagPrefix="uc" TagName="GenericPopup" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title></title>
    <style>
        body { font-family: sans-serif; }
        fieldset p { margin: 0.4em 0; }
    </style>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <h1>Vehicle and Tire Info</h1>
        <asp:UpdatePanel ID="upStep2" runat="server">
            <ContentTemplate>
                <asp:Panel ID="Panel1" runat="server">
                    <fieldset>
                        <legend>Dealer</legend>
                        <p>
                            <asp:TextBox ID="txtPurchaseDate" runat="server" placeholder="*Date of Purchase (M/D/YYYY)" />
                            <asp:ImageButton ID="btnCalander" runat="server" AlternateText="Calendar" OnClientClick="return false;" />
                            <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtPurchaseDate" PopupButtonID="btnCalander" />
                            <asp:RequiredFieldValidator ID="RequiredFieldValidator5" runat="server" ControlToValidate="txtPurchaseDate" Display="Dynamic" ErrorMessage="'Date of purchase' is required." />
                            <ajaxToolkit:ValidatorCalloutExtender ID="ValidatorCalloutExtender5" runat="server" TargetControlID="RequiredFieldValidator5" />
                        </p>
                        <p>
                            <asp:DropDownList ID="ddlDealerState" runat="server" AppendDataBoundItems="true" AutoPostBack="true" />
                            <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="ddlDealerState" Display="Dynamic" ErrorMessage="'Dealer State' is required." />
                            <ajaxToolkit:ValidatorCalloutExtender ID="ValidatorCalloutExtender3" runat="server" TargetControlID="RequiredFieldValidator3" />
                        </p>
                        <p>
                            <asp:DropDownList ID="ddlCity" runat="server" AppendDataBoundItems="true" AutoPostBack="true" />
                            <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="ddlCity" Display="Dynamic" ErrorMessage="'Dealer City' is required." />
                            <ajaxToolkit:ValidatorCalloutExtender ID="ValidatorCalloutExtender1" runat="server" TargetControlID="RequiredFieldValidator1" />
                        </p>
                        <p>
                            <asp:DropDownList ID="ddlDealerName" runat="server" AppendDataBoundItems="true" AutoPostBack="true" />
                            <asp:RequiredFieldValidator ID="RequiredFieldValidator9" runat="server" ControlToValidate="ddlDealerName" Display="Dynamic" ErrorMessage="'Dealer Name' is required." />
                            <ajaxToolkit:ValidatorCalloutExtender ID="ValidatorCalloutExtender9" runat="server" TargetControlID="RequiredFieldValidator9" />
                        </p>
                        <asp:RadioButtonList ID="rblDealerLocation" runat="server" />
                        <p>
                            <asp:TextBox ID="txtInvoiceNum" runat="server" />
                            <ajaxToolkit:TextBoxWatermarkExtender ID="TextBoxWatermarkExtender1" runat="server" TargetControlID="txtInvoiceNum" WatermarkText="*Invoice Number" />
                            <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="txtInvoiceNum" Display="Dynamic" ErrorMessage="'Invoice Number' is required." />
                            <ajaxToolkit:ValidatorCalloutExtender ID="ValidatorCalloutExtender4" runat="server" TargetControlID="RequiredFieldValidator4" />
                        </p>
                    </fieldset>
                    <fieldset>
                        <legend>Tires</legend>
                        <asp:Image ID="Image2" runat="server" AlternateText="" />
                        <p>
                            <asp:DropDownList ID="ddlTireModel" runat="server" AppendDataBoundItems="true" AutoPostBack="true" />
                            <asp:RequiredFieldValidator ID="RequiredFieldValidator6" runat="server" ControlToValidate="ddlTireModel" Display="Dynamic" ErrorMessage="'Tire Model' is required." />
                            <ajaxToolkit:ValidatorCalloutExtender ID="ValidatorCalloutExtender6" runat="server" TargetControlID="RequiredFieldValidator6" />
                        </p>
                        <p>
                            <asp:DropDownList ID="ddlTireSize" runat="server" AppendDataBoundItems="true" />
                            <asp:RequiredFieldValidator ID="RequiredFieldValidator7" runat="server" ControlToValidate="ddlTireSize" Display="Dynamic" ErrorMessage="'Tire Size' is required." />
                            <ajaxToolkit:ValidatorCalloutExtender ID="ValidatorCalloutExtender7" runat="server" TargetControlID="RequiredFieldValidator7" />
                        </p>
                    </fieldset>
                    <fieldset>
                        <legend>Vehicle</legend>
                        <p>
                            <asp:DropDownList ID="ddlYear" runat="server" AppendDataBoundItems="true" AutoPostBack="true" />
                            <asp:RequiredFieldValidator ID="RequiredFieldValidator8" runat="server" ControlToValidate="ddlYear" Display="Dynamic" ErrorMessage="'Year of Car' is required." />
                            <ajaxToolkit:ValidatorCalloutExtender ID="ValidatorCalloutExtender8" runat="server" TargetControlID="RequiredFieldValidator8" />
                        </p>
                        <p>
                            <asp:DropDownList ID="ddlCarMake" runat="server" AppendDataBoundItems="true" AutoPostBack="true" />
                            <asp:RequiredFieldValidator ID="RequiredFieldValidator10" runat="server" ControlToValidate="ddlCarMake" Display="Dynamic" ErrorMessage="'Make of Car' is required." />
                            <ajaxToolkit:ValidatorCalloutExtender ID="ValidatorCalloutExtender10" runat="server" TargetControlID="RequiredFieldValidator10" />
                        </p>
                        <p>
                            <asp:DropDownList ID="ddlCarModel" runat="server" AppendDataBoundItems="true" />
                            <asp:RequiredFieldValidator ID="RequiredFieldValidator11" runat="server" ControlToValidate="ddlCarModel" Display="Dynamic" ErrorMessage="'Model of Car' is required." />
                            <ajaxToolkit:ValidatorCalloutExtender ID="ValidatorCalloutExtender11" runat="server" TargetControlID="RequiredFieldValidator11" />
                        </p>
                    </fieldset>
                    <%-- Under Mono an ImageButton that causes validation posts back twice, by script and by
                         its own submit; validating in OnClientClick instead posts back once. --%>
                    <asp:ImageButton ID="btnNext" runat="server" AlternateText="Next" CausesValidation="false"
                        OnClientClick="if (typeof(Page_ClientValidate) == 'function') return Page_ClientValidate();" />
                </asp:Panel>
            </ContentTemplate>
        </asp:UpdatePanel>
        <asp:UpdateProgress ID="uprStep2" runat="server" AssociatedUpdatePanelID="upStep2">
            <ProgressTemplate>Loading...</ProgressTemplate>
        </asp:UpdateProgress>
        <uc:GenericPopup ID="ModalPopup" runat="server" />
    </form>
</body>
</html>
