' Stand-in for the Office add-in runtime's ribbon classes (Microsoft.Office.Tools.Ribbon and
' Microsoft.Office.Core), which can't be had here. They only hold what the add-in sets; a host
' shows them, raises a ribbon's Load (RaiseLoad) and a button's Click (PerformClick).
Imports System.ComponentModel
Imports System.Drawing

Namespace Microsoft.Office.Core
   Public Enum RibbonControlSize
      RibbonControlSizeLarge
   End Enum
End Namespace

Namespace Microsoft.Office.Tools.Ribbon

   Public Enum RibbonControlIdType
      Office
   End Enum

   Public Class RibbonControlId
      Public ControlIdType As RibbonControlIdType
   End Class

   Public Class RibbonUIEventArgs
      Inherits EventArgs
   End Class

   Public Class RibbonControlEventArgs
      Inherits EventArgs
   End Class

   ''' <summary>What every ribbon part has. Layout is the host's, so the layout calls do nothing.</summary>
   Public MustInherit Class RibbonComponent
      Inherits Component

      Public Name As String
      Public Label As String

      Public Sub SuspendLayout()
      End Sub

      Public Sub ResumeLayout(ByVal performLayout As Boolean)
      End Sub

      Public Sub PerformLayout()
      End Sub
   End Class

   Public Class OfficeRibbon
      Inherits RibbonComponent

      Public RibbonType As String
      Public ReadOnly Tabs As New List(Of RibbonTab)
      Public Event Load(ByVal sender As Object, ByVal e As RibbonUIEventArgs)

      Public Sub RaiseLoad()
         RaiseEvent Load(Me, New RibbonUIEventArgs)
      End Sub
   End Class

   Public Class RibbonTab
      Inherits RibbonComponent

      Public ReadOnly ControlId As New RibbonControlId
      Public ReadOnly Groups As New List(Of RibbonGroup)
   End Class

   Public Class RibbonGroup
      Inherits RibbonComponent

      Public ReadOnly Items As New List(Of RibbonButton)
   End Class

   Public Class RibbonButton
      Inherits RibbonComponent

      Public ControlSize As Microsoft.Office.Core.RibbonControlSize
      Public Image As Image
      Public ShowImage As Boolean
      Public Event Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs)

      Public Sub PerformClick()
         RaiseEvent Click(Me, New RibbonControlEventArgs)
      End Sub
   End Class

End Namespace
