' Stand-in for DevExpress.XtraTreeList.Menu.TreeListMenu: the tree's popup menu is a DXPopupMenu (core's menu stand-in).
Namespace DevExpress.XtraTreeList.Menu
    Partial Public Class TreeListMenu
        Inherits DevExpress.Utils.Menu.DXPopupMenu
    End Class
End Namespace
