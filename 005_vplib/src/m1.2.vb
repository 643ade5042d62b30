' Declares this form's controls as fields: a tool-strip content panel, a status strip with two
' status labels, a menu strip with many menu items, and a tab control. Every field is Friend
' WithEvents, so code in the same assembly can reach it, and methods in this partial class can
' bind to its events with Handles clauses. Assigning a new object to a field moves those handlers
' to the new object. Because the class inherits Form, an instance is a window.
Partial Public Class m1
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripContentPanel1 As System.Windows.Forms.ToolStripContentPanel
    ''' <summary>
    ''' Being a StatusStrip, this docks to the form's bottom by default; the two label fields below
    ''' show on it only once they are added to its Items collection.
    ''' </summary>
    Friend WithEvents 狀態列 As System.Windows.Forms.StatusStrip
    Friend WithEvents 狀態 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents 狀態1 As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' A ToolStripMenuItem shows only after it is added to this strip's Items or to another item's
    ''' DropDownItems, so the flat order of these fields says nothing about the menu tree.
    ''' </summary>
    Friend WithEvents 功能表 As System.Windows.Forms.MenuStrip
    ''' <summary>
    ''' Each menu item raises Click, which a Handles clause naming the field can catch; renaming a
    ''' field breaks every Handles clause that names it.
    ''' </summary>
    Friend WithEvents 檔案ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 編輯ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 視窗ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 說明ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 載入模型ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 離開ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 載入成果ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 另存新檔ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 儲存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 新增ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 刪除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 相關設定ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 瀏覽器設定ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents H3DSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 重新整理ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents H2DSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 診斷設定ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 自動化ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 右移ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 選擇ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 重做ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 復原ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DFCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UCFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 鑄件ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PMSPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FormingToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This and DFCToolStripMenuItem are separate objects, so a handler bound to one does not run
    ''' for the other.
    ''' </summary>
    Friend WithEvents DFCToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CFToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FormingToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ACMAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 左移ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 壓鑄ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CDTGToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This is a control of its own, not a menu entry; its pages live in its TabPages collection.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents 檢視ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModellingFlow1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModellingFlow2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PFRCMToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Like every field here, this stays Nothing until assigned, so touching it earlier throws
    ''' NullReferenceException.
    ''' </summary>
    Friend WithEvents 結構ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
