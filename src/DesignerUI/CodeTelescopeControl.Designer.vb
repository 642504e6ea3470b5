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


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me._previewBox = New System.Windows.Forms.PictureBox()
        Me._codeTelescopePanel = New System.Windows.Forms.Panel()
        Me._bottomHolder = New System.Windows.Forms.Panel()
        Me._tabImages = New System.Windows.Forms.ImageList(Me._components)
        Me._zoomTrack = New System.Windows.Forms.TrackBar()
        Me._advancedBtn = New System.Windows.Forms.Button()
        Me._mainHolder = New System.Windows.Forms.Panel()
        Me._middleHolder = New System.Windows.Forms.Panel()
        Me._iconImages = New System.Windows.Forms.ImageList(Me._components)
        Me._codeMenu = New System.Windows.Forms.ContextMenu()
        Me._subCodeMenu = New System.Windows.Forms.ContextMenu()
        Me._treeLabel = New System.Windows.Forms.Label()
        Me._browserLabel = New System.Windows.Forms.Label()
        Me._navTree = New System.Windows.Forms.TreeView()
        Me._treeTips = New System.Windows.Forms.ToolTip(Me._components)
        Me._browserHolder = New System.Windows.Forms.Panel()
        Me._treeSplitter = New System.Windows.Forms.Splitter()
        Me._insertBtn = New System.Windows.Forms.Button()
        Me._expandBtn = New System.Windows.Forms.Button()
        Me._helpBtn = New System.Windows.Forms.Button()
        Me._rightHolder = New System.Windows.Forms.Panel()
        Me._browserLabelHolder = New System.Windows.Forms.Panel()
        Me._treeLabelHolder = New System.Windows.Forms.Panel()
        Me._treeHolder = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        '_previewBox
        '
        Me._previewBox.Name = "_previewBox"
        Me._previewBox.Location = New System.Drawing.Point(8, 8)
        Me._previewBox.Size = New System.Drawing.Size(16, 16)
        Me._previewBox.TabIndex = 0
        Me.Controls.Add(Me._previewBox)
        '
        '_codeTelescopePanel
        '
        Me._codeTelescopePanel.Name = "_codeTelescopePanel"
        Me._codeTelescopePanel.Location = New System.Drawing.Point(8, 30)
        Me._codeTelescopePanel.Size = New System.Drawing.Size(320, 96)
        Me._codeTelescopePanel.TabIndex = 1
        Me.Controls.Add(Me._codeTelescopePanel)
        '
        '_bottomHolder
        '
        Me._bottomHolder.Name = "_bottomHolder"
        Me._bottomHolder.Location = New System.Drawing.Point(8, 132)
        Me._bottomHolder.Size = New System.Drawing.Size(320, 96)
        Me._bottomHolder.TabIndex = 2
        Me.Controls.Add(Me._bottomHolder)
        '
        '_zoomTrack
        '
        Me._zoomTrack.Name = "_zoomTrack"
        Me._zoomTrack.Location = New System.Drawing.Point(8, 234)
        Me._zoomTrack.Size = New System.Drawing.Size(320, 96)
        Me._zoomTrack.TabIndex = 3
        Me.Controls.Add(Me._zoomTrack)
        '
        '_advancedBtn
        '
        Me._advancedBtn.Name = "_advancedBtn"
        Me._advancedBtn.Location = New System.Drawing.Point(8, 336)
        Me._advancedBtn.Size = New System.Drawing.Size(90, 24)
        Me._advancedBtn.TabIndex = 4
        Me._advancedBtn.Text = "Advanced Btn"
        Me.Controls.Add(Me._advancedBtn)
        '
        '_mainHolder
        '
        Me._mainHolder.Name = "_mainHolder"
        Me._mainHolder.Location = New System.Drawing.Point(8, 366)
        Me._mainHolder.Size = New System.Drawing.Size(320, 96)
        Me._mainHolder.TabIndex = 5
        Me.Controls.Add(Me._mainHolder)
        '
        '_middleHolder
        '
        Me._middleHolder.Name = "_middleHolder"
        Me._middleHolder.Location = New System.Drawing.Point(8, 468)
        Me._middleHolder.Size = New System.Drawing.Size(320, 96)
        Me._middleHolder.TabIndex = 6
        Me.Controls.Add(Me._middleHolder)
        '
        '_treeLabel
        '
        Me._treeLabel.Name = "_treeLabel"
        Me._treeLabel.Location = New System.Drawing.Point(8, 570)
        Me._treeLabel.Size = New System.Drawing.Size(320, 20)
        Me._treeLabel.TabIndex = 7
        Me._treeLabel.Text = "Tree"
        Me.Controls.Add(Me._treeLabel)
        '
        '_browserLabel
        '
        Me._browserLabel.Name = "_browserLabel"
        Me._browserLabel.Location = New System.Drawing.Point(8, 596)
        Me._browserLabel.Size = New System.Drawing.Size(320, 20)
        Me._browserLabel.TabIndex = 8
        Me._browserLabel.Text = "Browser"
        Me.Controls.Add(Me._browserLabel)
        '
        '_navTree
        '
        Me._navTree.Name = "_navTree"
        Me._navTree.Location = New System.Drawing.Point(8, 622)
        Me._navTree.Size = New System.Drawing.Size(320, 96)
        Me._navTree.TabIndex = 9
        Me.Controls.Add(Me._navTree)
        '
        '_browserHolder
        '
        Me._browserHolder.Name = "_browserHolder"
        Me._browserHolder.Location = New System.Drawing.Point(8, 724)
        Me._browserHolder.Size = New System.Drawing.Size(320, 96)
        Me._browserHolder.TabIndex = 10
        Me.Controls.Add(Me._browserHolder)
        '
        '_treeSplitter
        '
        Me._treeSplitter.Name = "_treeSplitter"
        Me._treeSplitter.Location = New System.Drawing.Point(8, 826)
        Me._treeSplitter.Size = New System.Drawing.Size(320, 3)
        Me._treeSplitter.TabIndex = 11
        Me.Controls.Add(Me._treeSplitter)
        '
        '_insertBtn
        '
        Me._insertBtn.Name = "_insertBtn"
        Me._insertBtn.Location = New System.Drawing.Point(8, 835)
        Me._insertBtn.Size = New System.Drawing.Size(90, 24)
        Me._insertBtn.TabIndex = 12
        Me._insertBtn.Text = "Insert Btn"
        Me.Controls.Add(Me._insertBtn)
        '
        '_expandBtn
        '
        Me._expandBtn.Name = "_expandBtn"
        Me._expandBtn.Location = New System.Drawing.Point(8, 865)
        Me._expandBtn.Size = New System.Drawing.Size(90, 24)
        Me._expandBtn.TabIndex = 13
        Me._expandBtn.Text = "Expand Btn"
        Me.Controls.Add(Me._expandBtn)
        '
        '_helpBtn
        '
        Me._helpBtn.Name = "_helpBtn"
        Me._helpBtn.Location = New System.Drawing.Point(8, 895)
        Me._helpBtn.Size = New System.Drawing.Size(90, 24)
        Me._helpBtn.TabIndex = 14
        Me._helpBtn.Text = "Help Btn"
        Me.Controls.Add(Me._helpBtn)
        '
        '_rightHolder
        '
        Me._rightHolder.Name = "_rightHolder"
        Me._rightHolder.Location = New System.Drawing.Point(8, 925)
        Me._rightHolder.Size = New System.Drawing.Size(320, 96)
        Me._rightHolder.TabIndex = 15
        Me.Controls.Add(Me._rightHolder)
        '
        '_browserLabelHolder
        '
        Me._browserLabelHolder.Name = "_browserLabelHolder"
        Me._browserLabelHolder.Location = New System.Drawing.Point(8, 1027)
        Me._browserLabelHolder.Size = New System.Drawing.Size(320, 96)
        Me._browserLabelHolder.TabIndex = 16
        Me.Controls.Add(Me._browserLabelHolder)
        '
        '_treeLabelHolder
        '
        Me._treeLabelHolder.Name = "_treeLabelHolder"
        Me._treeLabelHolder.Location = New System.Drawing.Point(8, 1129)
        Me._treeLabelHolder.Size = New System.Drawing.Size(320, 96)
        Me._treeLabelHolder.TabIndex = 17
        Me.Controls.Add(Me._treeLabelHolder)
        '
        '_treeHolder
        '
        Me._treeHolder.Name = "_treeHolder"
        Me._treeHolder.Location = New System.Drawing.Point(8, 1231)
        Me._treeHolder.Size = New System.Drawing.Size(320, 96)
        Me._treeHolder.TabIndex = 18
        Me.Controls.Add(Me._treeHolder)
        '
        'CodeTelescopeControl
        '
        Me._editCodeItem = New Genghis.Windows.Forms.CoolMenuItem()
        Me._insertCodeItem = New Genghis.Windows.Forms.CoolMenuItem()
        Me._customizeItem = New Genghis.Windows.Forms.CoolMenuItem()
        Me._pagePropsItem = New Genghis.Windows.Forms.CoolMenuItem()
        Me._deleteItem = New Genghis.Windows.Forms.CoolMenuItem()
        Me._commentItem = New Genghis.Windows.Forms.CoolMenuItem()
        Me._browser = New AxSHDocVw.AxWebBrowser()
        Me._browser.Name = "_browser"
        Me._browser.Location = New System.Drawing.Point(8, 1333)
        Me._browser.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me._browser)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 640)
        Me.Name = "CodeTelescopeControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
