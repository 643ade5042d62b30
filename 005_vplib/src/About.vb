' Fills an About dialog from the application's assembly information when it loads, and shows a
' logo image that the form holds in _image until the form is disposed. The version label is filled
' only in Pro mode; in every other mode it is hidden.
#Region "Imports"
Imports System.ComponentModel
Imports System.IO
Imports vpwidget.globals
#End Region

Public NotInheritable Class About
#Region "Declarations"
    ''' <summary>
    ''' Copy of the logo owned by this form, shown in LogoPictureBox and released in About_Disposed.
    ''' </summary>
    Dim _image As Image
#End Region
#Region "Event Procedures"
    Private Sub About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Установка заголовка окна.
        Dim applicationTitle As String
        If My.Application.Info.Title <> String.Empty Then
            applicationTitle = My.Application.Info.Title
        Else
            ' Falls back to the assembly name with any extension removed when no title is set.
            applicationTitle = IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", applicationTitle)

        'inits labels.
        LabelProductName.Text = String.Format("{0} Version {1}.{2}.{3}", My.Application.Info.ProductName, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)

        If extd.mode = EMode.Pro Then
            LabelVersion.Text = Register.rgstrgetAbout()
        Else
            LabelVersion.Visible = False
        End If
        LabelCopyright.Text = My.Application.Info.Copyright
        LabelCompanyName.Text = My.Application.Info.CompanyName
        TextBoxDescription.Text = My.Application.Info.Description

        ' Insert program logo into picturebox
        Using img As Image = Image.FromFile(Globals.pcmb(extd.visdir, "Logo4.jpg"))
            ' Copying into a new Bitmap lets the Using block dispose the image loaded from file,
            ' so the file is not held open while the dialog shows the logo.
            _image = New Bitmap(img)
        End Using
        LogoPictureBox.Image = _image
    End Sub

    Private Sub About_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The check covers a form disposed before Load assigned the image.
        If _image IsNot Nothing Then
            _image.Dispose()
            _image = Nothing
        End If
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub
#End Region
End Class
