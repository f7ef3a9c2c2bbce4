<%@ Page Language="C#" AutoEventWireup="false" Inherits="Fennoren.Indent.Transaction.WebForm1" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Indent Print</title>
</head>
<body>
    <form id="form1" runat="server">
        <div id="lblResult" runat="server" visible="false">The indent could not be printed.</div>
        <dxxr:ReportToolbar ID="rptToolbar" runat="server" ReportViewerID="rptViewer">
            <Items>
                <dxxr:ReportToolbarButton ItemKind="Search" />
                <dxxr:ReportToolbarComboBox ItemKind="SaveFormat">
                    <Elements>
                        <dxxr:ListElement Text="Pdf" Value="pdf" />
                        <dxxr:ListElement Text="Xls" Value="xls" />
                        <dxxr:ListElement Text="Rtf" Value="rtf" />
                        <dxxr:ListElement Text="Html" Value="html" />
                        <dxxr:ListElement Text="Text" Value="txt" />
                    </Elements>
                </dxxr:ReportToolbarComboBox>
                <dxxr:ReportToolbarButton ItemKind="SaveToDisk" />
            </Items>
        </dxxr:ReportToolbar>
        <dxxr:ReportViewer ID="rptViewer" runat="server" />
        <dxxr:ReportToolbar ID="Reporttoolbar1" runat="server" ReportViewerID="rptViewer">
            <Items>
                <dxxr:ReportToolbarComboBox ItemKind="SaveFormat">
                    <Elements>
                        <dxxr:ListElement Text="Pdf" Value="pdf" />
                        <dxxr:ListElement Text="Xls" Value="xls" />
                        <dxxr:ListElement Text="Rtf" Value="rtf" />
                        <dxxr:ListElement Text="Html" Value="html" />
                        <dxxr:ListElement Text="Text" Value="txt" />
                    </Elements>
                </dxxr:ReportToolbarComboBox>
                <dxxr:ReportToolbarButton ItemKind="SaveToDisk" />
            </Items>
        </dxxr:ReportToolbar>
    </form>
</body>
</html>
