Imports System.ComponentModel
Imports AxLanviVia

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PSQAudioEditorAx
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PSQAudioEditorAx))
        Me.EditorContainerPanel = New System.Windows.Forms.Panel()
        Me.ctlEditor = New AxLanviVia.AxAudioEditor2()
        Me.EditorContainerPanel.SuspendLayout()
        CType(Me.ctlEditor, ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'EditorContainerPanel
        '
        Me.EditorContainerPanel.Controls.Add(Me.ctlEditor)
        Me.EditorContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditorContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.EditorContainerPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.EditorContainerPanel.Name = "EditorContainerPanel"
        Me.EditorContainerPanel.Size = New System.Drawing.Size(881, 470)
        Me.EditorContainerPanel.TabIndex = 1
        '
        'ctlEditor
        '
        Me.ctlEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlEditor.Enabled = True
        Me.ctlEditor.Location = New System.Drawing.Point(0, 0)
        Me.ctlEditor.Margin = New System.Windows.Forms.Padding(0)
        Me.ctlEditor.Name = "ctlEditor"
        Me.ctlEditor.OcxState = CType(resources.GetObject("ctlEditor.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ctlEditor.Size = New System.Drawing.Size(881, 470)
        Me.ctlEditor.TabIndex = 2
        '
        'PSQAudioEditorAx
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.EditorContainerPanel)
        Me.Name = "PSQAudioEditorAx"
        Me.Size = New System.Drawing.Size(881, 470)
        Me.EditorContainerPanel.ResumeLayout(False)
        CType(Me.ctlEditor, ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EditorContainerPanel As Panel
    Friend WithEvents ctlEditor As AxAudioEditor2
End Class
