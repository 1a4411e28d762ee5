' Builds an about box when the form loads: it fills labels from the assembly's application info,
' stacks them top to bottom with fixed gaps, and turns a list of components into clickable name
' and licence links. Layout runs in order, because each control's position comes from the one
' placed just before it. Clicking a link marks it visited and opens its address. Each handler
' catches its own exceptions and passes them, with the method name, to
' InsertRecords.InsertErrorLog.
Option Explicit On

Imports System.Windows.Forms

Public Class FrmApplicationInformation

    Private Sub FrmApplicationInformation_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            ' Enable Style of Forms Element
            Application.EnableVisualStyles()

            Dim NewLocation As New Point

            ' ModuleTitle
            lblAppDescription.Text = My.Application.Info.Description
            ' The form's width becomes the description label's width plus 24 pixels, and each
            ' control below gets that label's width, so the description sets the width of the
            ' whole dialog.
            Me.Size = New Size(lblAppDescription.Width + 24, Me.Height)

            ' lblCopyRight
            NewLocation = New Point(lblCopyRight.Location.X, lblAppDescription.Location.Y + lblAppDescription.Height + 10)
            lblCopyRight.Location = NewLocation
            lblCopyRight.Width = lblAppDescription.Width
            lblCopyRight.Text = My.Application.Info.CompanyName & " " & "(" & My.Application.Info.Copyright & ")"

            ' lblAbout
            NewLocation = New Point(lblAbout.Location.X, lblCopyRight.Location.Y + lblCopyRight.Height + 10)
            lblAbout.Location = NewLocation
            lblAbout.Width = lblAppDescription.Width
            lblAbout.Text = "This software uses:"

            ' pnlLicences
            NewLocation = New Point(pnlLicences.Location.X, lblAbout.Location.Y + lblAbout.Height + 5)
            pnlLicences.Location = NewLocation
            pnlLicences.Width = lblAppDescription.Width

            ' llblLicences
            llblLicences.MaximumSize = New Size(pnlLicences.Width - 40, 0)
            llblLicences.DisabledLinkColor = Color.Red
            llblLicences.VisitedLinkColor = Color.Blue
            llblLicences.LinkBehavior = LinkBehavior.HoverUnderline
            llblLicences.LinkColor = Color.Coral
            llblLicences.TabIndex = 0
            llblLicences.TabStop = True

            ' The link offsets below depend on this exact text, including the line break between
            ' entries. One vbCrLf per entry: Mono's LinkLabel cannot lay out the pieces that blank
            ' lines add to these fourteen links.
            llblLicences.Text = "DocumentFormat.OpenXml 2.19.0 by Microsoft under MIT License." & vbCrLf
            llblLicences.Text += "FontAwesome.Sharp 6.3.0 by Awesome Incremented and Contributors under Apache-2.0 license." & vbCrLf
            llblLicences.Text += "SourceGrid 4.4.0 by Davide Icardi and Darius Damalakas under SourceGrid LICENSE (MIT style)." & vbCrLf
            llblLicences.Text += "SpreadsheetLight 3.5.0 by Vincent Tan under MIT License." & vbCrLf
            llblLicences.Text += "Stub.System.Data.SQLite.Core.NetFramework 1.0.117 by SQLite Development Team under Public Domain." & vbCrLf
            llblLicences.Text += "System.Data.SQLite.Core 1.0.117 by SQLite Development Team under Public Domain." & vbCrLf
            llblLicences.Text += "System.Drawing.Common 7.0.0 by Microsoft under MIT License."

            ' Each link is a start offset and a length into the text built above, counted in
            ' characters with each vbCrLf adding 2. For example, "DocumentFormat.OpenXml"
            ' runs 0–21 (22 chars) and "MIT License" starts at 49. That line ends at 61, so the
            ' next line starts at 63. Changing any text above shifts every later offset.
            llblLicences.Links.Add(0, 22, "https://github.com/dotnet/Open-XML-SDK")
            llblLicences.Links.Add(49, 11, "https://licenses.nuget.org/MIT")

            ' For this entry, the line starts at 63 and runs 89 characters, so with its vbCrLf the
            ' next entry starts at 154. "Apache-2.0 license" begins 70 characters into the line,
            ' which gives 133.
            llblLicences.Links.Add(63, 17, "https://github.com/awesome-inc/FontAwesome.Sharp")
            llblLicences.Links.Add(133, 18, "https://github.com/awesome-inc/FontAwesome.Sharp/blob/main/LICENSE")

            llblLicences.Links.Add(154, 10, "https://github.com/siemens/sourcegrid")
            llblLicences.Links.Add(215, 18, "https://github.com/siemens/sourcegrid/blob/master/LICENSE")

            llblLicences.Links.Add(248, 16, "https://spreadsheetlight.com/")
            llblLicences.Links.Add(292, 11, "https://spreadsheetlight.com/license/")

            llblLicences.Links.Add(306, 41, "https://system.data.sqlite.org/")
            llblLicences.Links.Add(389, 13, "https://www.sqlite.org/copyright.html")

            llblLicences.Links.Add(405, 23, "https://system.data.sqlite.org/")
            llblLicences.Links.Add(470, 13, "https://www.sqlite.org/copyright.html")

            llblLicences.Links.Add(486, 21, "https://dot.net/")
            llblLicences.Links.Add(533, 11, "https://licenses.nuget.org/MIT")

        Catch ex As Exception
            ' A failure here is logged, not shown, so the form still opens with whatever was set
            ' before the exception.
            InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub FrmApplicationInformation_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Dim formWidth As Integer = Me.Width
    End Sub

    ''' <summary>
    ''' Closes and then disposes the form, and any exception is logged the same way as in Load.
    ''' </summary>
    Private Sub BtnCloseFrmApplicationInformation_Click(sender As Object, e As EventArgs) Handles BtnCloseFrmApplicationInformation.Click
        Try
            Me.Close()
            Me.Dispose()
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub llblLicences_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblLicences.LinkClicked
        Try
            Dim target As String = ""
            ' Marking the clicked link as visited makes it draw in the visited colour set in Load.
            llblLicences.Links(llblLicences.Links.IndexOf(e.Link)).Visited = True
            ' LinkData holds the address given to Links.Add. A link with no data makes ToString
            ' throw, which lands in the catch.
            target = e.Link.LinkData.ToString
            ' Only data that begins with "http" goes to Process.Start. Anything else is shown in a
            ' message box, and every address added in Load takes the first branch.
            If target.Length > 0 And target.StartsWith("http") Then
                System.Diagnostics.Process.Start(target)
            Else
                MessageBox.Show(Me, "Item clicked: " & target)
            End If

        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

End Class
