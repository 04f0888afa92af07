' Declares the form's constructor, its disposal and the per-instance state the form keeps: flags,
' file paths, two eight-slot arrays of icon-list controls, a port count with algorithm-kind flags,
' and one-slot temp file arrays. Construction only runs InitializeComponent.
#Region "Imports"

Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Xml
Imports Microsoft.VisualBasic
Imports CustomFormControls

#End Region

Partial Public Class VNAUncertainty
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the components throws.
        Try
            ' The component container is released only on explicit disposal, and only if it was
            ' created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer


#Region "Variable Declarations"

    Private SuspendChangeHandler As Boolean = True
    Private CurrentSaveDirectory As String = ""
    Private MenuFile As String = ""

    ''' <summary>
    ''' An upper bound of 7 gives eight slots, indexes 0 to 7.
    ''' </summary>
    Private flvPort(7) As CustomFormControls.FLV_VariableIconList
    Private flvDUTPort(7) As CustomFormControls.FLV_VariableIconList
    Private myNumberOfPorts As Integer = 2
    Private myAlgorithmIsMultiport As Boolean = False
    Private myAlgorithmIsOneport As Boolean = False
    Private myAlgorithIsWaveRepresentation As Boolean = False

#End Region

#Region "Variable Declarations"

    ''' <summary>
    ''' Declared with no type, so the field is an Object holding a boxed False.
    ''' </summary>
    Private ThisMenuHasBeenInitialized = False

    Private myAskIfNotComplete As Boolean = True

    ''' <summary>
    ''' An upper bound of 0 gives each array a single slot, index 0.
    ''' </summary>
    Private myTempFileName(0) As String
    Private myTempFileElement(0) As XmlNode
#End Region


    Private runAndClose As Boolean = False

End Class
