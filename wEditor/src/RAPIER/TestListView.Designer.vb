Option Strict Off
Option Explicit On 

Namespace RAPIER
Partial Class TestListView
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents LVModules As System.Windows.Forms.ListView
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TestListView))
        Me.LVModules = New System.Windows.Forms.ListView
        Me.myImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BtnViewSelectedModules = New System.Windows.Forms.Button
        Me.LblCursorPos = New System.Windows.Forms.Label
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'LVModules
        '
        Me.LVModules.CheckBoxes = True
        Me.LVModules.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.LVModules.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LVModules.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LVModules.LargeImageList = Me.myImageList
        Me.LVModules.Location = New System.Drawing.Point(24, 56)
        Me.LVModules.MultiSelect = False
        Me.LVModules.Name = "LVModules"
        Me.LVModules.Size = New System.Drawing.Size(416, 272)
        Me.LVModules.SmallImageList = Me.myImageList
        Me.LVModules.TabIndex = 0
        Me.LVModules.View = System.Windows.Forms.View.Details
        '
        'myImageList
        '
        Me.myImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.myImageList.ImageStream = CType(resources.GetObject("myImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.myImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'BtnViewSelectedModules
        '
        Me.BtnViewSelectedModules.Location = New System.Drawing.Point(160, 344)
        Me.BtnViewSelectedModules.Name = "BtnViewSelectedModules"
        Me.BtnViewSelectedModules.Size = New System.Drawing.Size(144, 23)
        Me.BtnViewSelectedModules.TabIndex = 1
        Me.BtnViewSelectedModules.Text = "View Selected Modules"
        '
        'LblCursorPos
        '
        Me.LblCursorPos.Location = New System.Drawing.Point(200, 24)
        Me.LblCursorPos.Name = "LblCursorPos"
        Me.LblCursorPos.TabIndex = 2
        Me.LblCursorPos.Text = "Cursor Position"
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 393
        '
        'TestListView
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(464, 398)
        Me.Controls.Add(Me.LblCursorPos)
        Me.Controls.Add(Me.BtnViewSelectedModules)
        Me.Controls.Add(Me.LVModules)
        Me.Name = "TestListView"
        Me.Text = "TestListView"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents myImageList As System.Windows.Forms.ImageList
    Friend WithEvents BtnViewSelectedModules As System.Windows.Forms.Button
    Friend WithEvents LblCursorPos As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
End Class
End Namespace
