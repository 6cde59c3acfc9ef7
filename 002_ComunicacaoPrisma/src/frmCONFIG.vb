Imports Secullum.Com8x
Imports System.Net.NetworkInformation
Imports System.Threading
Imports Secullum.ControlsNet.secFUNCOES

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCONFIG
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkDESATIVAR_ICMP As CheckBox
    Friend WithEvents lblSEGURANCA As Label
    Friend WithEvents chkVIA_WIFI As CheckBox
    Friend WithEvents lblAUTENTICACAO As Label
    Friend WithEvents lblUSUARIO As Label
    Friend WithEvents txtUSUARIO As Secullum.ControlsNet.secTEXT
    Friend WithEvents lblSENHA_USUARIO As Label
    Friend WithEvents txtSENHA_USUARIO As Secullum.ControlsNet.secTEXT
    Friend WithEvents tabUSUARIOS As TabPage
    Friend WithEvents pnlUSUARIOS As Secullum.ControlsNet.secPANEL
    Friend WithEvents chkGERENCIAR_DADOS As CheckBox
    Friend WithEvents btnUSUARIO_CANCELAR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents btnUSUARIO_CONCLUIR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents chkEVENTOS As CheckBox
    Friend WithEvents chkDATA_HORA As CheckBox
    Friend WithEvents chkCONFIGURACOES As CheckBox
    Friend WithEvents chkCOLABORADORES As CheckBox
    Friend WithEvents chkEMPREGADOR As CheckBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtCARTAO_MENU As Secullum.ControlsNet.secTEXT
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtNOME As Secullum.ControlsNet.secTEXT
    Friend WithEvents btnUSUARIO_EXCLUIR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents btnUSUARIO_ALTERAR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents btnUSUARIO_INCLUIR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents btnRECEBER_LISTA_USUARIOS As Secullum.ControlsNet.secBOTAO
    Friend WithEvents dgvLISTA_USUARIO As DataGridView
    Friend WithEvents mskCPF As Secullum.ControlsNet.secMASKED
    Friend WithEvents mskSENHA_ACESSO As Secullum.ControlsNet.secMASKED
    Friend WithEvents cboTIPO_RECEBIMENTO As Secullum.ControlsNet.secCOMBOBOX
    Friend WithEvents lblTIPO_RECEBIMENTO As Label
    Friend WithEvents lblULT_ENDERECO_MEMORIA As Label
    Friend WithEvents txtULT_ENDERECO_MEMORIA As Secullum.ControlsNet.secTEXT
    Friend WithEvents cboMODO_TCP As Secullum.ControlsNet.secCOMBOBOX
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents txtIP_SERVIDOR As Secullum.ControlsNet.secTEXT
    Friend WithEvents lnkOBTER_IP As LinkLabel
    Friend WithEvents chkGRAVAR_LOGS As CheckBox

    ''' <summary>
    ''' WithEvents lets any method with a Handles objPRISMA clause receive this object's events.
    ''' Assigning a new instance moves those handlers to it, and setting the field to Nothing
    ''' detaches them, so the field must be assigned before any event is expected.
    ''' </summary>
    Friend WithEvents objPRISMA As Comunicacao8x
    ''' <summary>
    ''' Controls on this form belong to the thread that created them. Any work running on this
    ''' thread must reach them through Invoke or BeginInvoke, or WinForms raises a cross-thread
    ''' InvalidOperationException when debugging.
    ''' </summary>
    Private thrCOMUNICACAO As Thread
    ''' <summary>
    ''' Both DataTable fields start as Nothing. Any code reading them before they are assigned has
    ''' to check for that first.
    ''' </summary>
    Private dtSTATUS As DataTable
    ''' <summary>
    ''' A Boolean field starts as False, so the form begins in the unchanged state until something
    ''' sets it.
    ''' </summary>
    Private alterou_dados As Boolean
    Private dtLISTA_USUARIOS As DataTable

End Class
