Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Partial Public Class dalderixProductData
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
    
#End Region
End Class
