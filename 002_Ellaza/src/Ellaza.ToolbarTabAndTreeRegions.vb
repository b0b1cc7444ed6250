#Region "Imports"

Imports System.Data.SqlClient
Imports Briderix.CalriTo.Zip
Imports Syncfusion.Windows.Forms.Tools

#End Region

Partial Public Class Ellaza
    Inherits HurrevacBaseForm


#Region "Toolbar"

#End Region

#Region "Tabbed Textboxes"

#End Region

#Region "TreeView Popup Menus"

#End Region

#Region "Tree View Tab"

#End Region


#Region "TabControls"

#End Region

#Region "Archives Tab"

#End Region

End Class
