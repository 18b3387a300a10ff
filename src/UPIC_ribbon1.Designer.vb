Partial Class UPIC_ribbon1
   Inherits Microsoft.Office.Tools.Ribbon.OfficeRibbon

   <System.Diagnostics.DebuggerNonUserCode()> _
   Public Sub New(ByVal container As System.ComponentModel.IContainer)
      MyClass.New()

      'Required for Windows.Forms Class Composition Designer support
      If (container IsNot Nothing) Then
         container.Add(Me)
      End If

   End Sub

   <System.Diagnostics.DebuggerNonUserCode()> _
   Public Sub New()
      MyBase.New()

      'This call is required by the Component Designer.
      InitializeComponent()

   End Sub

   'Component overrides dispose to clean up the component list.
   <System.Diagnostics.DebuggerNonUserCode()> _
   Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      Try
         If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
         End If
      Finally
         MyBase.Dispose(disposing)
      End Try
   End Sub

   'Required by the Component Designer
   Private components As System.ComponentModel.IContainer

   'NOTE: The following procedure is required by the Component Designer
   'It can be modified using the Component Designer.  Do not modify it
   'using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
      Me.Tab1 = New Microsoft.Office.Tools.Ribbon.RibbonTab
      Me.UpicNotepadOffice = New Microsoft.Office.Tools.Ribbon.RibbonGroup
      Me.btnPrint = New Microsoft.Office.Tools.Ribbon.RibbonButton
      Me.Tab1.SuspendLayout()
      Me.UpicNotepadOffice.SuspendLayout()
      Me.SuspendLayout()
      '
      'Tab1
      '
      Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
      Me.Tab1.Groups.Add(Me.UpicNotepadOffice)
      Me.Tab1.Label = "TabAddIns"
      Me.Tab1.Name = "Tab1"
      '
      'UpicNotepadOffice
      '
      Me.UpicNotepadOffice.Items.Add(Me.btnPrint)
      Me.UpicNotepadOffice.Label = "UPIC 印刷"
      Me.UpicNotepadOffice.Name = "UpicNotepadOffice"
      '
      'btnPrint
      '
      Me.btnPrint.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
      Me.btnPrint.Image = My.Resources.Resources.icon
      Me.btnPrint.Label = "印刷"
      Me.btnPrint.Name = "btnPrint"
      Me.btnPrint.ShowImage = True
      '
      'UPIC_ribbon1
      '
      Me.Name = "UPIC_ribbon1"
      Me.RibbonType = "Microsoft.PowerPoint.Presentation"
      Me.Tabs.Add(Me.Tab1)
      Me.Tab1.ResumeLayout(False)
      Me.Tab1.PerformLayout()
      Me.UpicNotepadOffice.ResumeLayout(False)
      Me.UpicNotepadOffice.PerformLayout()
      Me.ResumeLayout(False)

   End Sub

   Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
   Friend WithEvents UpicNotepadOffice As Microsoft.Office.Tools.Ribbon.RibbonGroup
   Friend WithEvents btnPrint As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
