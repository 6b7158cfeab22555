Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Partial Public Class dalderixProductData
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Builds the product data form; Visual Basic requires MyBase.New to come first, so
    ''' InitializeComponent always runs after it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
#End Region
End Class
