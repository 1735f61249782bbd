' Switches the current thread's culture at runtime and reapplies a form's localized resources so
' that its text and layout follow the new language. SetLanguage applies the form's own "$this"
' entry, then walks the control tree recursively. Tool strip items and drop-down sub-items are
' reached through separate overloads, because they do not appear in Controls. Any exception makes
' SetLanguage return False, and the culture may already have been changed when that happens.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading
Public Class LanguageHelper
    Public Shared Function SetLanguage(ByVal languageName As String, ByVal frm As Form) As Boolean

        Try
            ' The UI culture selects which resource set ApplyResources reads, and the plain
            ' culture drives number and date formatting. GetCultureInfo throws on an unknown name.
            Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(languageName)
            Thread.CurrentThread.CurrentCulture = CultureInfo.GetCultureInfo(languageName)
            Dim resources As New ComponentResourceManager(frm.GetType())
            resources.ApplyResources(frm, "$this")
            ApplyResouce(frm, resources)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Shared Sub ApplyResouce(ByVal control As Control, ByVal res As ComponentResourceManager)
        For Each c As Control In control.Controls
            ' Resources are looked up by the control's Name, so a control without matching entries
            ' keeps its current properties.
            res.ApplyResources(c, c.Name)
            ApplyResouce(c, res)

            ' MenuStrip and StatusStrip derive from ToolStrip, so the subclass test catches them;
            ' their items are not child controls.
            If c.GetType() Is GetType(ToolStrip) Or c.GetType().IsSubclassOf(GetType(ToolStrip)) Then
                ' The cast makes the compiler choose the ToolStrip overload, since overloads are
                ' resolved by static type.
                ApplyResouce(CType(c, ToolStrip), res)
            End If
        Next
    End Sub
    Private Shared Sub ApplyResouce(ByVal toolstrip As ToolStrip, ByVal resources As ComponentResourceManager)
        If toolstrip.Items.Count > 0 Then
            For Each item As ToolStripItem In toolstrip.Items
                ApplyResouce(item, resources)
            Next
        End If
    End Sub

    Private Shared Sub ApplyResouce(ByVal item As ToolStripItem, ByVal resources As ComponentResourceManager)
        resources.ApplyResources(item, item.Name)
        ' Menu items, drop-down buttons and split buttons derive from ToolStripDropDownItem; their
        ' nested items are reached only through DropDownItems.
        If item.GetType().IsSubclassOf(GetType(ToolStripDropDownItem)) Then
            Dim dropItem As ToolStripDropDownItem = CType(item, ToolStripDropDownItem)
            If dropItem.DropDownItems.Count > 0 Then
                For Each subItem As ToolStripItem In dropItem.DropDownItems
                    ApplyResouce(subItem, resources)
                Next
            End If
        End If
    End Sub
End Class
