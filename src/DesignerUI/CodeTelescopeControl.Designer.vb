Namespace DesignerUI
Partial Class CodeTelescopeControl
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            Dim currentClass As String = Me.GetType.ToString
            BaseClasses.Utils.StringUtils.Trace(currentClass & " disposed")
            If (Not (Me._components Is Nothing)) Then
                Me._components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend _components As System.ComponentModel.IContainer

    Friend WithEvents _previewBox As System.Windows.Forms.PictureBox
    Friend WithEvents _codeTelescopePanel As System.Windows.Forms.Panel
    Friend WithEvents _bottomHolder As System.Windows.Forms.Panel
    Friend WithEvents _tabImages As System.Windows.Forms.ImageList
    Friend WithEvents _zoomTrack As System.Windows.Forms.TrackBar
    Friend WithEvents _advancedBtn As System.Windows.Forms.Button
    Friend WithEvents _mainHolder As System.Windows.Forms.Panel
    Friend WithEvents _middleHolder As System.Windows.Forms.Panel
    Friend _iconImages As System.Windows.Forms.ImageList

#Region "Context Menus to Override Function"

    Friend WithEvents _editCodeItem As Genghis.Windows.Forms.CoolMenuItem

    Friend WithEvents _insertCodeItem As Genghis.Windows.Forms.CoolMenuItem

    Friend WithEvents _codeMenu As System.Windows.Forms.ContextMenu

    Friend WithEvents _subCodeMenu As System.Windows.Forms.ContextMenu

    Friend WithEvents _customizeItem As Genghis.Windows.Forms.CoolMenuItem

    Friend WithEvents _pagePropsItem As Genghis.Windows.Forms.CoolMenuItem

    Friend WithEvents _deleteItem As Genghis.Windows.Forms.CoolMenuItem
    Friend WithEvents _commentItem As Genghis.Windows.Forms.CoolMenuItem

#End Region

    Friend WithEvents _treeLabel As System.Windows.Forms.Label
    Friend WithEvents _browserLabel As System.Windows.Forms.Label
    Friend WithEvents _navTree As System.Windows.Forms.TreeView
    Friend WithEvents _browser As AxSHDocVw.AxWebBrowser

    Friend WithEvents _treeTips As System.Windows.Forms.ToolTip
    Friend WithEvents _browserHolder As System.Windows.Forms.Panel
    Friend WithEvents _treeSplitter As System.Windows.Forms.Splitter

    Friend WithEvents _insertBtn As System.Windows.Forms.Button
    Friend WithEvents _expandBtn As System.Windows.Forms.Button
    Friend WithEvents _helpBtn As System.Windows.Forms.Button
    Friend WithEvents _rightHolder As System.Windows.Forms.Panel
    Friend WithEvents _browserLabelHolder As System.Windows.Forms.Panel
    Friend WithEvents _treeLabelHolder As System.Windows.Forms.Panel
    Friend WithEvents _treeHolder As System.Windows.Forms.Panel

End Class
End Namespace
