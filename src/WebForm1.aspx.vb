' Builds an indent print report through a plug-in chosen by name and shows it in a DevExpress
' report viewer. On each load the page opens a connection and writes the indent's keys into
' ViewState. On the first request it also trims the export-format list of both toolbars to the one
' format the store option allows. It then loads the plug-in assembly by reflection, fills the
' plug-in's properties from ViewState and gives the object returned by CreatePrint to the viewer.
' The checkMode flag decides how an InvalidCastException is handled: before the instance is
' converted, the page falls back to IndentFormatFactory; after that, it hides the viewer and shows
' lblResult.
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports DevExpress.Utils
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports Fennoren.Shopaid.Interfaces
Imports System.Drawing.Printing
Imports Fennoren.Web.Help
Imports System.Reflection
Imports System.Xml

Imports System.Web
Imports System.Web.HttpServerUtility
Imports DevExpress.Web
Imports DevExpress.XtraReports.Web
Imports System.Data
Imports DevExpress.XtraReports.UI.ReportPrintTool

Public Class WebForm1
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents lblResult As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents rptToolbar As Global.DevExpress.XtraReports.Web.ReportToolbar
    Protected WithEvents rptViewer As Global.DevExpress.XtraReports.Web.ReportViewer
    Protected WithEvents Reporttoolbar1 As Global.DevExpress.XtraReports.Web.ReportToolbar

    ''' <summary>
    ''' Page-level connection, opened at the start of each load. The option lookup and the factory
    ''' fallback use it, and the Finally block closes it.
    ''' </summary>
    Dim con As Data.Common.DbConnection
    Dim IndentBillFormatText As String
    Dim ParentFolderName As String = ""
    ''' <summary>
    ''' Holds the last step reached in Page_Load, as a numeric string.
    ''' </summary>
    Dim ErrChk As String = ""
    Dim i As IIndentPrint
    Dim s As Object
    Dim XMLString As String = ""
    Dim PrintXML As XmlDocument
    Dim PrintNode As XmlNode
    Dim StoreCode As Integer
    Dim IndentNumber As Integer
    Dim RegionCode As Integer
    Dim IndentDate As Date
    Dim IndentSeries As String
    Dim Type As String
    Dim FilePath As String
    ''' <summary>
    ''' Stays False until the plug-in instance has been converted to IIndentPrint. It starts False,
    ''' so any InvalidCastException raised before that conversion takes the factory fallback rather
    ''' than the error label.
    ''' </summary>
    Dim checkMode As Boolean
    Dim IsPending As Boolean
    ''' <summary>
    ''' The values 1, 2 and 3 limit the export list to Pdf, Xls or Rtf. Any other value leaves the
    ''' toolbar lists as they are.
    ''' </summary>
    Dim AllowUserToExport As Integer = 0

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ErrChk = "1"
            con = Helper.GetConnection()
            If con.State <> Data.ConnectionState.Open Then
                con.Open()
            End If

            ErrChk = "2"
            ' These keys are written on every load, postbacks included, so the values read back
            ' below are always these.
            Me.ViewState("StoreCode") = 2
            Me.ViewState("IndentDate") = "2015-07-21"
            Me.ViewState("IndentNo") = 1
            Me.ViewState("IndentSeries") = "IA"
            Me.ViewState("RegionCode") = 2
            Me.ViewState("Type") = "Indent"
            Me.ViewState("Status") = True

            If Not IsPostBack Then


                AllowUserToExport = Helper.GetOptionValue4ParamKey("AllowUserExport", CInt(Me.ViewState("StoreCode")), con, Nothing)
                ' Takes the second-to-last toolbar item as the format combo box. This conversion
                ' runs while checkMode is still False, so a failing cast here goes to the factory
                ' fallback.
                Dim rptToolbarComboBox As DevExpress.XtraReports.Web.ReportToolbarComboBox = rptToolbar.Items(rptToolbar.Items.Count - 2)
                Dim reporttoolbar1ComboBox As DevExpress.XtraReports.Web.ReportToolbarComboBox = Reporttoolbar1.Items(Reporttoolbar1.Items.Count - 2)


                If AllowUserToExport = 1 Then
                    rptToolbarComboBox.Elements.Clear()
                    reporttoolbar1ComboBox.Elements.Clear()

                    ' Each toolbar gets its own ListElement instance with the same text and value.
                    Dim listelement As New DevExpress.XtraReports.Web.ListElement
                    listelement.Text = "Pdf"
                    listelement.Value = "pdf"
                    Dim listelement1 As New DevExpress.XtraReports.Web.ListElement
                    listelement1.Text = "Pdf"
                    listelement1.Value = "pdf"

                    rptToolbarComboBox.Elements.Add(listelement)
                    reporttoolbar1ComboBox.Elements.Add(listelement1)
                ElseIf AllowUserToExport = 2 Then
                    rptToolbarComboBox.Elements.Clear()
                    reporttoolbar1ComboBox.Elements.Clear()

                    Dim listelement As New DevExpress.XtraReports.Web.ListElement
                    listelement.Text = "Xls"
                    listelement.Value = "Xls"
                    Dim listelement1 As New DevExpress.XtraReports.Web.ListElement
                    listelement1.Text = "Xls"
                    listelement1.Value = "Xls"

                    rptToolbarComboBox.Elements.Add(listelement)
                    reporttoolbar1ComboBox.Elements.Add(listelement1)
                ElseIf AllowUserToExport = 3 Then
                    rptToolbarComboBox.Elements.Clear()
                    reporttoolbar1ComboBox.Elements.Clear()

                    Dim listelement As New DevExpress.XtraReports.Web.ListElement
                    listelement.Text = "Rtf"
                    listelement.Value = "Rtf"
                    Dim listelement1 As New DevExpress.XtraReports.Web.ListElement
                    listelement1.Text = "Rtf"
                    listelement1.Value = "Rtf"

                    rptToolbarComboBox.Elements.Add(listelement)
                    reporttoolbar1ComboBox.Elements.Add(listelement1)
                End If
            End If

            FilePath = ""

            Me.ViewState("PlugFormatText") = "ElteRia"


            ' The conversions from ViewState are implicit. An InvalidCastException here also lands
            ' in the factory fallback, because checkMode is still False.
            StoreCode = Me.ViewState("StoreCode")
            IndentDate = Me.ViewState("IndentDate")
            IndentNumber = Me.ViewState("IndentNo")
            IndentSeries = Me.ViewState("IndentSeries")
            RegionCode = Me.ViewState("RegionCode")
            Type = Me.ViewState("Type")
            IsPending = Me.ViewState("Status")
            FilePath = ""

            ' This local s shadows the field s and is typed IIndentPrint, so assigning the created
            ' object converts it to the interface.
            Dim s As IIndentPrint = Nothing
            Dim t As System.Type = Nothing
            ErrChk = "4"
            ' The assembly and the type share one name built from PlugFormatText. For example,
            ' "ElteRia" loads assembly "Fennoren.Indent.Transaction.ElteRia" and its type of the
            ' same name.
            Dim a As System.Reflection.Assembly = System.Reflection.Assembly.Load("Fennoren.Indent.Transaction." & Me.ViewState("PlugFormatText").ToString())
            ' A missing assembly makes Load throw. A missing type makes GetType return Nothing,
            ' and CreateInstance then throws ArgumentNullException. Neither is an
            ' InvalidCastException, so both leave the page after Finally runs.
            t = a.GetType("Fennoren.Indent.Transaction." & Me.ViewState("PlugFormatText").ToString())
            checkMode = False
            ' If the created type does not implement IIndentPrint, this assignment throws
            ' InvalidCastException while checkMode is False.
            s = Activator.CreateInstance(t)
            checkMode = True
            ErrChk = "5"
            Dim report As Object
            ' Opens a second connection that shadows the field. It is disposed at End Using, after
            ' CreatePrint has returned.
            Using con As Data.Common.DbConnection = Helper.GetConnection
                ErrChk = "6"
                con.Open()
                With s
                    ErrChk = "7"
                    .StoreCode = Me.ViewState("StoreCode") ' StoreCode
                    .RegionCode = Me.ViewState("RegionCode")  'RegionCode
                    .TransactionDate = Me.ViewState("IndentDate") ' BillDate
                    .TransactionNumber = Me.ViewState("IndentNo") ' BillNumber
                    .TransactionSeries = Me.ViewState("IndentSeries") ' BillSeries
                    .IsPending = Me.ViewState("Status")
                    .Type = Me.ViewState("Type")
                    .Connection = con
                    ErrChk = "8"
                    report = s.CreatePrint()
                End With
            End Using
            ErrChk = "9"

            rptViewer.Report = report
        Catch ex As InvalidCastException
            ' Reached with checkMode False when the plug-in cannot be used as IIndentPrint. The
            ' factory builds the format from the same PlugFormatText and the same ViewState
            ' values.
            If Not checkMode Then
                Dim w As IIndentPrint = IndentFormatFactory.PlugFormat(Me.ViewState("PlugFormatText"))
                With w
                    .StoreCode = Me.ViewState("StoreCode")
                    .RegionCode = Me.ViewState("RegionCode")
                    .TransactionDate = Me.ViewState("IndentDate")
                    .TransactionNumber = Me.ViewState("IndentNo")
                    .TransactionSeries = Me.ViewState("IndentSeries")
                    .IsPending = Me.ViewState("Status")
                    .Type = Me.ViewState("Type")
                    ' Uses the page-level connection, which is still open because Finally runs
                    ' only after this handler.
                    .Connection = con
                End With
                Me.rptViewer.Report = w.CreatePrint()
            Else
                ' Handles a cast failure after the conversion, for example in a property
                ' assignment or in CreatePrint. It hides the viewer and the second toolbar and
                ' shows the label instead; rptToolbar stays visible.
                rptViewer.Visible = False
                Reporttoolbar1.Visible = False
                lblResult.Visible = True
            End If
        Finally
            ' Closes only the page-level connection. The one from the Using block is already
            ' disposed.
            If Not con Is Nothing Then
                con.Close()
            End If
        End Try
    End Sub

End Class
