' Extends the standard print preview dialog with a Printer button that opens a print dialog,
' applies the chosen printer to the previewed document and shows the printer's name in a status
' strip. The constructor adds the extra controls once and makes sure a document exists before its
' printer settings are read. The click handler then swaps in the new settings and refreshes the
' label, and the load handler sizes and centres the window.
Imports System.Drawing.Printing
Imports System.Windows.Forms

Public Class MyPrintPreviewDialogWithPrinterSelect
  Inherits System.Windows.Forms.PrintPreviewDialog

    Private WithEvents dlgPrint As New PrintDialog
    Private WithEvents tb As ToolStrip
    Private WithEvents btPrint As New System.Windows.Forms.ToolStripButton
    Private WithEvents btPrinter As New System.Windows.Forms.ToolStripButton
    Private WithEvents ssStatusStrip As New System.Windows.Forms.StatusStrip
    Private WithEvents btPage As New System.Windows.Forms.ToolStripButton
    Dim ToolStripStatusLabel1 As New ToolStripStatusLabel

    Public Sub New()
        Initialize()
    End Sub



    Private Sub Initialize()


        Me.dlgPrint.ShowNetwork = True
        ' A PrintDocument is created here because the status label below reads its
        ' PrinterSettings; the label is set only here and after a printer is chosen.
        If Me.Document Is Nothing Then
            Me.Document = New Printing.PrintDocument()
        End If
        ' The built-in tool strip is found by its type; Mono's preview has a ToolBar instead, so
        ' there the Printer button gets a strip of its own.
        Me.tb = Me.Controls.OfType(Of ToolStrip)().FirstOrDefault()
        If tb Is Nothing Then
            tb = New ToolStrip
            Me.Controls.Add(tb)
        End If

        Me.btPrint = CType(Me.tb.Items("printtoolbarbutton"), ToolStripButton)


        Dim ToolStripSeparator2 As New System.Windows.Forms.ToolStripSeparator()
        tb.Items.Add(ToolStripSeparator2)
        btPrinter.Name = "printerselect"
        btPrinter.Text = "Printer"
        btPrinter.DisplayStyle = ToolStripItemDisplayStyle.Text

        tb.Items.Add(Me.btPrinter)
        ' Looking the button up by name returns the instance just added, so the WithEvents Click
        ' handler stays attached.
        Me.btPrinter = CType(Me.tb.Items("printerselect"), ToolStripButton)

        Me.ToolStripStatusLabel1.Text = Me.Document.PrinterSettings.PrinterName
        ssStatusStrip.Items.Add(ToolStripStatusLabel1)
        Me.Controls.Add(ssStatusStrip)

    End Sub
    Private Sub btPrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrinter.Click
        If dlgPrint.ShowDialog(Globals.mf) = Windows.Forms.DialogResult.OK Then
            If Me.Document Is Nothing Then
            Else
                Me.Document.PrinterSettings = dlgPrint.PrinterSettings
                ' Each confirmed printer choice also switches the page to landscape, whatever the
                ' dialog's page settings were.
                Me.Document.DefaultPageSettings.Landscape = True

                Me.ToolStripStatusLabel1.Text = Document.PrinterSettings.PrinterName
            End If

        End If
    End Sub

    Private Sub PrintPreViewForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The window takes 90% of the primary screen in each direction before it is centred; for
        ' example, 1920x1080 gives 1728x972.
        Me.Width = CInt(Screen.PrimaryScreen.Bounds.Width * 0.9)
        Me.Height = CInt(Screen.PrimaryScreen.Bounds.Height * 0.9)
        PrintPreviewControl.AutoZoom = True    'this is default
        Me.CenterToScreen()
    End Sub

End Class
