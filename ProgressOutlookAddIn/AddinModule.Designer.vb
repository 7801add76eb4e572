Partial Class AddinModule

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the designer
    'It can be modified using the designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.adxOlFormsManager = New AddinExpress.OL.ADXOlFormsManager(Me.components)
        Me.adxOlFormsCollectionItem1 = New AddinExpress.OL.ADXOlFormsCollectionItem(Me.components)
        '
        'adxOlFormsManager
        '
        Me.adxOlFormsManager.Items.Add(Me.adxOlFormsCollectionItem1)
        '
        'adxOlFormsCollectionItem1
        '
        Me.adxOlFormsCollectionItem1.FormClassName = "ProgressOutlookAddIn.ProgressPlusIntegration"

    End Sub
    Friend WithEvents adxOlFormsManager As AddinExpress.OL.ADXOlFormsManager
    Friend WithEvents adxOlFormsCollectionItem1 As AddinExpress.OL.ADXOlFormsCollectionItem
End Class
