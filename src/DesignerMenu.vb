''' <summary>
''' Context menu with Copy and Paste items that send "COPY" or "PASTE" as a CommandEventArgs to the
''' designer's OnCommand. The click handlers capture the constructor argument, so they keep using
''' that designer even if the Designer property is later reassigned.
''' </summary>
Public Class DesignerMenu
    Inherits ContextMenuStrip


    Public Property Designer As Designer

    Public Sub New(ByVal designer As Designer)
        Me.Designer = designer

        'コピー
        Dim copyMenu = New ToolStripMenuItem("コピー")
        AddHandler copyMenu.Click, Sub()
                                       designer.OnCommand(New Designer.CommandEventArgs With {.CommandName = "COPY"})
                                   End Sub
        Me.Items.Add(copyMenu)

        '張り付ける
        Dim pasteMenu = New ToolStripMenuItem("貼り付け")
        AddHandler pasteMenu.Click, Sub()
                                        designer.OnCommand(New Designer.CommandEventArgs With {.CommandName = "PASTE"})
                                    End Sub
        Me.Items.Add(pasteMenu)


    End Sub
End Class
