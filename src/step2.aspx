<%@ Page Language="C#" AutoEventWireup="false" Inherits="mobile_CydeTec_user_step2" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="ajaxToolkit" %>
<%@ Register Src="~/controls/GenericPopupMobile.ascx" TagName="GenericPopupMobile" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta name="viewport" content="width=device-width, initial-scale=1" />
    <title></title>
    <style>
        body { font-family: sans-serif; margin: 8px; }
        .baseControl { width: 100%; box-sizing: border-box; padding: 4px; margin: 4px 0; }
        .requiredCSS { border: 2px solid #c33; }
        .selectedCSS { border: 2px solid #3a3; }
        .popup { position: fixed; top: 20%; left: 5%; right: 5%; background: #fff; border: 2px solid #333; padding: 12px; }
    </style>
</head>
<body>
<form id="form1" runat="server">
<asp:ScriptManager ID="smStep2" runat="server" />
<asp:UpdatePanel ID="upStep2" runat="server">
<ContentTemplate>
<h1>Vehicle and Tire Info</h1>
<table style="width: 100%">
    <tr><td>
        <asp:DropDownList ID="ddlPromotion" runat="server" AutoPostBack="true" CssClass="baseControl" />
        <asp:RequiredFieldValidator ID="rfvPromotion" runat="server" ControlToValidate="ddlPromotion" Display="None" ErrorMessage="Please choose your promotion." />
        <ajaxToolkit:ValidatorCalloutExtender ID="vcePromotion" runat="server" TargetControlID="rfvPromotion" />
        <ajaxToolkit:Accordion ID="Accordion1" runat="server">
            <Panes>
                <ajaxToolkit:AccordionPane ID="AccordionPane2" runat="server">
                    <Header>Promotion details</Header>
                    <Content><asp:Image ID="Image1" runat="server" ImageUrl="~/images/promotion.png" AlternateText="Promotion details" /></Content>
                </ajaxToolkit:AccordionPane>
            </Panes>
        </ajaxToolkit:Accordion>
    </td></tr>
    <tr><td>
        <asp:TextBox ID="txtPurchaseDate" runat="server" CssClass="baseControl" />
        <asp:RequiredFieldValidator ID="rfvPurchaseDate" runat="server" ControlToValidate="txtPurchaseDate" Display="None" ErrorMessage="Please enter the date of purchase." />
        <ajaxToolkit:ValidatorCalloutExtender ID="vcePurchaseDate" runat="server" TargetControlID="rfvPurchaseDate" />
        <asp:ImageButton ID="btnCalander" runat="server" ImageUrl="~/images/calendar.png" AlternateText="Calendar" CausesValidation="false" />
        <ajaxToolkit:TextBoxWatermarkExtender ID="tbwPurchaseDate" runat="server" TargetControlID="txtPurchaseDate" WatermarkText="*Date of Purchase (MM/DD/YYYY)" />
        <ajaxToolkit:CalendarExtender ID="cePurchaseDate" runat="server" TargetControlID="txtPurchaseDate" PopupButtonID="btnCalander" />
    </td></tr>
    <tr><td>
        <asp:DropDownList ID="ddlDealerState" runat="server" AutoPostBack="true" CssClass="baseControl" />
        <asp:RequiredFieldValidator ID="rfvDealerState" runat="server" ControlToValidate="ddlDealerState" Display="None" ErrorMessage="Please choose the dealer's state." />
        <ajaxToolkit:ValidatorCalloutExtender ID="vceDealerState" runat="server" TargetControlID="rfvDealerState" />
    </td></tr>
    <tr><td>
        <asp:DropDownList ID="ddlCity" runat="server" AutoPostBack="true" CssClass="baseControl" />
        <asp:RequiredFieldValidator ID="rfvCity" runat="server" ControlToValidate="ddlCity" Display="None" ErrorMessage="Please choose the dealer's city." />
        <ajaxToolkit:ValidatorCalloutExtender ID="vceCity" runat="server" TargetControlID="rfvCity" />
    </td></tr>
    <tr><td>
        <asp:DropDownList ID="ddlDealerName" runat="server" AutoPostBack="true" CssClass="baseControl" />
        <asp:RequiredFieldValidator ID="rfvDealerName" runat="server" ControlToValidate="ddlDealerName" Display="None" ErrorMessage="Please choose the dealer." />
        <ajaxToolkit:ValidatorCalloutExtender ID="vceDealerName" runat="server" TargetControlID="rfvDealerName" />
    </td></tr>
    <tr id="trDealerLocation" runat="server" style="display: none">
        <td><asp:RadioButtonList ID="rblDealerLocation" runat="server" /></td>
    </tr>
    <tr><td>
        <asp:TextBox ID="txtInvoiceNum" runat="server" CssClass="baseControl" />
        <ajaxToolkit:Accordion ID="accRedemptions" runat="server">
            <Panes>
                <ajaxToolkit:AccordionPane ID="AccordionPane1" runat="server">
                    <Header>Where is my invoice number?</Header>
                    <Content><asp:Image ID="Image2" runat="server" ImageUrl="~/images/invoice.png" AlternateText="Sample invoice" /></Content>
                </ajaxToolkit:AccordionPane>
            </Panes>
        </ajaxToolkit:Accordion>
        <ajaxToolkit:TextBoxWatermarkExtender ID="tbwInvoiceNumber" runat="server" TargetControlID="txtInvoiceNum" WatermarkText="*Invoice Number" />
        <asp:RequiredFieldValidator ID="rfvInvoiceNumber" runat="server" ControlToValidate="txtInvoiceNum" Display="None" ErrorMessage="Please enter the invoice number." />
        <ajaxToolkit:ValidatorCalloutExtender ID="vceInvoiceNumber" runat="server" TargetControlID="rfvInvoiceNumber" />
    </td></tr>
    <tr><td>
        <asp:DropDownList ID="ddlTireModel" runat="server" AutoPostBack="true" CssClass="baseControl" />
        <asp:RequiredFieldValidator ID="rfvTireModel" runat="server" ControlToValidate="ddlTireModel" Display="None" ErrorMessage="Please choose the tire model." />
        <ajaxToolkit:ValidatorCalloutExtender ID="vceTireModel" runat="server" TargetControlID="rfvTireModel" />
    </td></tr>
    <tr><td>
        <asp:DropDownList ID="ddlTireSize" runat="server" CssClass="baseControl" />
        <asp:RequiredFieldValidator ID="rfvTireSize" runat="server" ControlToValidate="ddlTireSize" Display="None" ErrorMessage="Please choose the tire size." />
        <ajaxToolkit:ValidatorCalloutExtender ID="vceTireSize" runat="server" TargetControlID="rfvTireSize" />
    </td></tr>
    <tr><td>
        <asp:DropDownList ID="ddlYear" runat="server" AutoPostBack="true" CssClass="baseControl" />
        <asp:RequiredFieldValidator ID="rfvYear" runat="server" ControlToValidate="ddlYear" Display="None" ErrorMessage="Please choose the year of your car." />
        <ajaxToolkit:ValidatorCalloutExtender ID="vceYear" runat="server" TargetControlID="rfvYear" />
    </td></tr>
    <tr><td>
        <asp:DropDownList ID="ddlCarMake" runat="server" AutoPostBack="true" CssClass="baseControl" />
        <asp:RequiredFieldValidator ID="rfvCarMake" runat="server" ControlToValidate="ddlCarMake" Display="None" ErrorMessage="Please choose the make of your car." />
        <ajaxToolkit:ValidatorCalloutExtender ID="vceCarMake" runat="server" TargetControlID="rfvCarMake" />
    </td></tr>
    <tr><td>
        <asp:DropDownList ID="ddlCarModel" runat="server" CssClass="baseControl" />
        <asp:RequiredFieldValidator ID="rfvCarModel" runat="server" ControlToValidate="ddlCarModel" Display="None" ErrorMessage="Please choose the model of your car." />
        <ajaxToolkit:ValidatorCalloutExtender ID="vceCarModel" runat="server" TargetControlID="rfvCarModel" />
    </td></tr>
    <tr><td>
        <asp:Button ID="btnBack" runat="server" Text="Back" CausesValidation="false" OnClick="btnBack_Click" />
        <asp:Button ID="btnNext" runat="server" Text="Next" OnClick="btnNext_Click" />
    </td></tr>
</table>
</ContentTemplate>
</asp:UpdatePanel>
<asp:UpdateProgress ID="uprStep2" runat="server" AssociatedUpdatePanelID="upStep2">
    <ProgressTemplate>Please wait...</ProgressTemplate>
</asp:UpdateProgress>
<uc:GenericPopupMobile ID="ModalPopup" runat="server" />
</form>
</body>
</html>
