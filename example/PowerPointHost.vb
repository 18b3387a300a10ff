' Example host, doing PowerPoint's and the Office runtime's part for the add-in: it opens the
' slide pictures given as arguments as the active presentation, makes the add-in's ribbon, raises
' its Load and shows each group of each tab with its buttons; a click raises the button's Click.
' The slide list is the window's selection, in the order the slides are selected.
Imports System.Windows.Forms
Imports Microsoft.Office.Tools.Ribbon
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Module PowerPointHost

   Sub Main(ByVal pictureFiles As String())
      Dim app As New PowerPoint.Application
      app.OpenPictures(pictureFiles)

      Dim window As New Form With {.Text = "PowerPoint", .Width = 640, .Height = 480}
      Dim slides As New ListBox With {.Dock = DockStyle.Fill, .SelectionMode = SelectionMode.MultiExtended}
      Dim ribbonBar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
      window.Controls.Add(slides)
      window.Controls.Add(ribbonBar)

      Dim ribbon As New UpicNotepadOffice.UPIC_ribbon1
      ribbon.RaiseLoad()
      For Each tab As RibbonTab In ribbon.Tabs
         For Each group As RibbonGroup In tab.Groups
            Dim box As New GroupBox With {.Text = group.Label, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
            Dim buttons As New FlowLayoutPanel With {.Location = New Drawing.Point(6, 18), .AutoSize = True}
            box.Controls.Add(buttons)
            For Each item As RibbonButton In group.Items
               Dim button As New Button With {.Text = item.Label, .Image = If(item.ShowImage, item.Image, Nothing),
                                              .TextImageRelation = TextImageRelation.ImageAboveText, .AutoSize = True}
               AddHandler button.Click, Sub() item.PerformClick()
               buttons.Controls.Add(button)
            Next
            ribbonBar.Controls.Add(box)
         Next
      Next

      For i As Integer = 1 To pictureFiles.Length
         slides.Items.Add(i & ": " & IO.Path.GetFileName(pictureFiles(i - 1)))
      Next
      Dim selected As New List(Of Integer)
      AddHandler slides.SelectedIndexChanged,
         Sub()
            Dim current As List(Of Integer) = slides.SelectedIndices.Cast(Of Integer)().Select(Function(i) i + 1).ToList()
            selected = selected.Where(AddressOf current.Contains).Concat(current.Except(selected)).ToList()
            app.ActiveWindow.SelectSlides(selected.ToArray())
         End Sub

      Application.Run(window)
   End Sub

End Module
