' Declares part of a Windows Forms dialog for springs: status-bar and pitch controls, private
' state holding compression, extension and torsion spring objects, a placement, and an IronCAD
' shape part with its element. It also imports user32 calls for setting focus and posting key
' messages. Dispose frees the designer container before the base form cleans up.
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports System.Windows.Forms

Imports IRO = IronCAD.Interop
Imports interop.ICApiIronCAD

Namespace PROSprings
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgSprings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Designer container, which can be Nothing when no components were added; Dispose checks for
    ''' that.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusLabelDatFile As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents txtPitchCompressed As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label

#Region "Private decls"

    Private m_bOnEdit As Boolean
    Private m_bOnInit As Boolean
    Private m_iSpringType As Integer
    Private m_bUpdateComponent As Boolean
    Private m_cCompression As SpringCompression
    Private m_cExtension As SpringExtension
    Private m_cTorsion As SpringTorsion
    Private m_cPlacement As Placement

    Private m_objShapePart As Object
    Private m_cIZElement As IZElement

#End Region 'Private members

#Region "Windows messaging"

    ''' <summary>
    ''' Used with the key constants below, these calls move focus to a window and queue key-down or
    ''' key-up messages for it.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" _
      Alias "SetFocus" (ByVal hWnd As Integer) As Integer

    Private Declare Function apiPostMessage Lib "user32" _
      Alias "PostMessageA" (ByVal hWnd As Integer, _
      ByVal wMsg As Integer, ByVal wParam As Integer, _
      ByVal lParam As Integer) As Integer

    Private Const WM_KEYDOWN = &H100
    Private Const WM_KEYUP = &H101

#End Region 'Windows messaging

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form is still disposed if releasing the components
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
