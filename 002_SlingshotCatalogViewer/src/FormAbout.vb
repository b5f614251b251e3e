Imports IxneLia.SharedCodeCS.Util

Public Class FormAbout

#Region "Declarations"

    ''' <summary>
    ''' Holds the assembly metadata values collected in one reflection pass. Any attribute the
    ''' assembly lacks is left as Nothing.
    ''' </summary>
    Private Structure AssemblyAttributes
        Dim Name As String
        Dim Title As String
        Dim Description As String
        Dim Product As String
        Dim Version As String     ' major.minor.build.revision
        Dim Company As String
        Dim Copyright As String
        Dim Trademark As String
    End Structure

#End Region

#Region "Form Events"

    Private Sub FormAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both Enter and Esc go through the OK button, so either key closes the box.
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdOK
        Me.CenterToScreen()

        pictboxAbout.Image = Icons.About.ToBitmap()
        lblVersion.Text = "Version " & Me.GetAssemblyAttributes.Version
        ' A missing wrapper is taken to mean there is no server connection, so there is no URL to
        ' show.
        If IxneLiaApplication.TransWrapper Is Nothing Then
            lblServerURL.Text = "Server: Not connected."
        Else
            lblServerURL.Text = "Server: " & IxneLiaApplication.TransWrapper.ServerUrl
        End If
        lblFrameworkVersion.Text = "Framework: " & System.Environment.Version.ToString
        lblCopyright.Text = "Copyright " & Me.GetAssemblyAttributes.Copyright & " " & _
            Me.GetAssemblyAttributes.Company
        ShowRegistration()
    End Sub

    ''' <summary>
    ''' Reads the registration values from TheClient and sets the button caption: Register when
    ''' nothing is stored yet, Edit when something is.
    ''' </summary>
    Private Sub ShowRegistration()
        Try
            Me.txtRegistrationName.Text = TheClient.RegistrationName
            Me.txtRegistrationCompany.Text = TheClient.RegistrationCompany
            ' The button offers Register only when both fields are empty; a stored company with no
            ' name, for example, still gives Edit.
            If Me.txtRegistrationName.Text = "" And Me.txtRegistrationCompany.Text = "" Then
                Me.cmdRegister.Text = "&Register..."
            Else
                Me.cmdRegister.Text = "&Edit..."
            End If
        Catch ex As Exception
            ' If reading fails, both boxes show a placeholder and the button caption is left as it
            ' was.
            Me.txtRegistrationCompany.Text = "*Unable to Read*"
            Me.txtRegistrationName.Text = "*Unable to Read*"
        End Try
    End Sub

#End Region

#Region "Button Clicks"

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The registration dialog keeps what it is given in the program's settings; on OK the name and
    ''' company also go to the registry, which this box reads. Cancel changes nothing.
    ''' </summary>
    Private Sub cmdRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegister.Click
        Dim registration As New IxneLia.SharedCode2.ProductRegistration.Form
        If registration.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TheClient.RegistrationName = IxneLia.SharedCode2.ProductRegistration.RegistrationInfo.Name
            TheClient.RegistrationCompany = IxneLia.SharedCode2.ProductRegistration.RegistrationInfo.Company
            ' Redraws the boxes and button caption so they show what was just stored.
            ShowRegistration()
        End If
    End Sub

#End Region

#Region "Subs/Functions"

    ''' <summary>
    ''' Collects the name and version from the assembly's full name and the rest from its custom
    ''' attributes. Any exception returns whatever was filled in up to that point.
    ''' </summary>
    Private Function GetAssemblyAttributes() As AssemblyAttributes
        Dim aryAttributes() As Object
        Dim nCount As Integer
        Dim aryAssemblyInfo() As String
        Dim strDelimit As String = ","c
        Dim strValueDelimit As String = "="
        Dim assy As Reflection.Assembly
        Dim author As Reflection.AssemblyCompanyAttribute
        Dim copy As Reflection.AssemblyCopyrightAttribute
        Dim describe As Reflection.AssemblyDescriptionAttribute
        Dim product As Reflection.AssemblyProductAttribute
        Dim trademark As Reflection.AssemblyTrademarkAttribute
        Dim title As Reflection.AssemblyTitleAttribute
        Dim strDelimitVal As String = "="c

        Dim assyAttributes As New AssemblyAttributes

        Try
            assy = Reflection.Assembly.GetEntryAssembly()
            aryAssemblyInfo = assy.FullName.Split(strDelimit)
            assyAttributes.Name = aryAssemblyInfo(0)
            assyAttributes.Version = aryAssemblyInfo(1).Split(strDelimitVal)(1)
            aryAttributes = assy.GetCustomAttributes(False)
            For nCount = 0 To aryAttributes.Length - 1
                ' Attributes are matched by their full type name, and any attribute type not
                ' listed here is skipped.
                Select Case aryAttributes(nCount).GetType.ToString()
                    Case "System.Reflection.AssemblyCompanyAttribute"
                        author = CType(aryAttributes(nCount), Reflection.AssemblyCompanyAttribute)
                        assyAttributes.Company = author.Company.ToString()
                    Case "System.Reflection.AssemblyCopyrightAttribute"
                        copy = CType(aryAttributes(nCount), Reflection.AssemblyCopyrightAttribute)
                        assyAttributes.Copyright = copy.Copyright.ToString()
                    Case "System.Reflection.AssemblyDescriptionAttribute"
                        describe = CType(aryAttributes(nCount), Reflection.AssemblyDescriptionAttribute)
                        assyAttributes.Description = describe.Description.ToString()
                    Case "System.Reflection.AssemblyProductAttribute"
                        product = CType(aryAttributes(nCount), Reflection.AssemblyProductAttribute)
                        assyAttributes.Product = product.Product.ToString()
                    Case "System.Reflection.AssemblyTrademarkAttribute"
                        trademark = CType(aryAttributes(nCount), Reflection.AssemblyTrademarkAttribute)
                        assyAttributes.Trademark = trademark.Trademark.ToString()
                    Case "System.Reflection.AssemblyTitleAttribute"
                        title = CType(aryAttributes(nCount), Reflection.AssemblyTitleAttribute)
                        assyAttributes.Title = title.Title.ToString()
                End Select
            Next
            Return assyAttributes
        Catch
            ' A failure, such as there being no entry assembly, blanks the name and returns the
            ' partly filled structure. Fields left as Nothing then show as empty text in the
            ' labels.
            assyAttributes.Name = ""
            Return assyAttributes
        End Try
    End Function

#End Region


End Class
