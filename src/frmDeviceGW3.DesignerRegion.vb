Imports System.Data.OleDb
Imports System.IO.Ports
Imports System.ComponentModel
Imports VB = Microsoft.VisualBasic



Partial Public Class frmDeviceGW3
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


End Class
