' Designer half of a partial order-entry form. It declares the price, quantity, trigger price,
' book type, client type, back-office and send controls as WithEvents fields, so Handles clauses
' can bind to them. It also holds per-form order state (market, exchange, side, tick size, symbol,
' mode and client flags) and disposes the designer component container when the form closes.
Imports GUI
Imports System.Runtime.InteropServices
Imports HTTPRequestHelper.HTTPHelper
Imports FastradeReports.Report

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmFastOrderEntryPanel
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the component container
        ' throws.
        Try
            ' The container is disposed only on an explicit Dispose call (disposing True), not
            ' during finalization, and it stays Nothing when no designer components were created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call releases the form's own window and control resources after the
            ' components are disposed.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblDisclosedVolume As System.Windows.Forms.Label
    Friend WithEvents pnlPrice As System.Windows.Forms.Panel
    Friend WithEvents txtPrice As System.Windows.Forms.TextBox
    Friend WithEvents lblPrice As System.Windows.Forms.Label
    Friend WithEvents pnlQuantity As System.Windows.Forms.Panel
    Friend WithEvents txtVolume As System.Windows.Forms.TextBox
    Friend WithEvents lblQuantity As System.Windows.Forms.Label
    Friend WithEvents pnlTriggerPrice As System.Windows.Forms.Panel
    Friend WithEvents txtTriggerPrice As System.Windows.Forms.TextBox
    Friend WithEvents lblTriggerPrice As System.Windows.Forms.Label
    Friend WithEvents pnlBookType As System.Windows.Forms.Panel
    Friend WithEvents cboBookType As System.Windows.Forms.ComboBox
    Friend WithEvents lblBookType As System.Windows.Forms.Label
    Friend WithEvents CmpPanel5 As System.Windows.Forms.Panel
    Friend WithEvents pnlBackOfficeId As System.Windows.Forms.Panel
    Friend WithEvents ctlBackOfficeId As LoginBackOfficeIdControl.BackOffice
    Friend WithEvents chkRetainClient As System.Windows.Forms.CheckBox
    Friend WithEvents pnlClientType As System.Windows.Forms.Panel
    Friend WithEvents cboClientType As System.Windows.Forms.ComboBox
    Friend WithEvents lblClientType As System.Windows.Forms.Label
    Friend WithEvents pnlPro As System.Windows.Forms.Panel
    Friend WithEvents chkProClient As System.Windows.Forms.CheckBox
    Friend WithEvents btnSend As GUI.cmpButton
    Friend WithEvents chkDelivery As System.Windows.Forms.CheckBox

    Public Const NO_OF_PARAMETERS As Integer = 35
    ''' <summary>
    ''' Class-level Dim fields are Private; one field is typed for cash orders and the other for
    ''' derivatives orders.
    ''' </summary>
    Dim mobjCashOrderInfo As OrderEntry.CashOrderInfo
    Dim mobjDerOrderInfo As OrderEntry.DerivativesOrderInfo

    Private mintMarketId As Integer
    Private mintExchangeId As Integer
    Private mstrBuySellIndicator As String
    Private mdblTickSize As Double
    Private mstrSymbol As String
    Private Mode As OrderEntry.BuySellCashControl.MODES
    Private mblnClearingControls As Boolean
    Public PRO_CLIENT_INDICATOR As Boolean
    Private mblnInstitutionalClient As Boolean
    ''' <summary>
    ''' Subscribers attach to this event with the OrderSentEventHandler signature.
    ''' </summary>
    Public Event OrderSent As OrderSentEventHandler
    Public Property IsEquityOrder As Boolean

#Region "Variables | Objects"
    Private mobjMessageArrivedDelegate As ResponseReturned
#End Region
End Class
