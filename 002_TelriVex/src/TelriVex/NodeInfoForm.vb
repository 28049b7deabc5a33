' Shows the attributes of one CNode read-only in a property grid. The owner form calls
' UpdateDisplay with the selected node. A Nothing node clears the grid. Any other node is stored,
' and PopulateGrid builds a fresh PropertyBag from it: first the fields every node gets, then
' extra fields chosen by node type. Each value is turned into text when the bag is built, so the
' grid shows a snapshot rather than live node state. When the form closes it hides itself and
' reports this to the owner through SetNodeInfoFormState.
Imports PropertyGridEx
Imports Ralvavan.Windows.Forms
Imports Elvimex_FactoryDotNET
Imports System.Windows.Forms
Imports Ralvavan
Imports UIPersistLib

Namespace TelriVex
Public Class NodeInfoForm
    Private formPersistence As FormPersistence
    ''' <summary>
    ''' Last node passed to UpdateDisplay that was not Nothing; a Nothing call clears the grid but
    ''' leaves this field as it was.
    ''' </summary>
    Dim mySelectedNode As CNode=Nothing
    ''' <summary>
    ''' Replaced by a new bag on every PopulateGrid call, so specs from an earlier node never carry
    ''' over to the next one.
    ''' </summary>
    Private myPropertyBag As Ralvavan.Windows.Forms.PropertyBag
    ''' <summary>
    ''' Told when this form closes, so the owner can track whether the node info window is showing.
    ''' </summary>
    Private myOwner As TelriVexForm

    Sub New(ByVal owner As TelriVexForm)
        MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Remove Reset Button From NodeInfoPropertyGridEx
		NodeInfoPropertyGridEx.ToolStrip.Items(3).Visible = False
		' The buttons are hidden by index, so this depends on the order of items in the
		' PropertyGridEx toolstrip.
		NodeInfoPropertyGridEx.ToolStrip.Items(4).Visible = False
		' The persistence key joins the application's product name and this form's Name with a
		' backslash.
		formPersistence = New FormPersistence(Me, System.Windows.Forms.Application.ProductName & "\" & Me.Name, 1)
		myOwner = owner
    End Sub

    ''' <summary>
    ''' Entry point for selection changes; only a non-Nothing node replaces mySelectedNode and
    ''' rebuilds the bag.
    ''' </summary>
    Friend Sub UpdateDisplay(ByVal selectedNode As Elvimex_FactoryDotNET.CNode)
        ' With no node, the grid is emptied and refreshed and no bag is built.
        If selectedNode Is Nothing Then
            Me.NodeInfoPropertyGridEx.SelectedObject = Nothing
            Me.NodeInfoPropertyGridEx.Refresh()
            Exit Sub
        End If

        mySelectedNode = selectedNode
        PopulateGrid()
    End Sub

    ''' <summary>
    ''' Builds the whole bag from mySelectedNode and then hands it to the grid as its only selected
    ''' object.
    ''' </summary>
    Private Sub PopulateGrid()

        myPropertyBag = New Ralvavan.Windows.Forms.PropertyBag()
        Dim textProp As PropertySpec
        Dim values As ArrayList

        ' bag_GetValue answers GetValue from each spec's default value, and every value below is
        ' stored there as the last constructor argument.
        AddHandler myPropertyBag.GetValue, New Ralvavan.Windows.Forms.PropertySpecEventHandler(AddressOf Me.bag_GetValue)
        AddHandler myPropertyBag.SetValue, New Ralvavan.Windows.Forms.PropertySpecEventHandler(AddressOf Me.bag_SetValue)


        If Not (mySelectedNode Is Nothing) Then

            ' Every spec is typed String and gets its text at build time. Later changes on the
            ' node show only after UpdateDisplay is called again.
            textProp = New PropertySpec("GenICam Name", "GenICam Name", GetType(String), "Properties", "This is the name to be used directly from the GenICam API", mySelectedNode.Name)
            myPropertyBag.Properties.Add(textProp)


            textProp = New PropertySpec("Display Name", "Display Name", GetType(String), "Properties", "This is the User Friendly name used by the SDK", mySelectedNode.DisplayName)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("Name Space", "Name Space", GetType(String), "Properties", "GenICam Name Space", mySelectedNode.NameSpace.ToString)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("Visibility", "Visibility", GetType(String), "Properties", "GenICam Visibility", mySelectedNode.Visibility.ToString)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("Caching Mode", "Caching Mode", GetType(String), "Properties", "GenICam Caching Mode", mySelectedNode.CachingMode.ToString)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("IsCachable", "IsCachable", GetType(String), "Properties", "GenICam IsCachable", mySelectedNode.IsCachable.ToString)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("Polling Time", "Polling Time", GetType(String), "Properties", "GenICam Pollingtime", mySelectedNode.PollingTime.ToString)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("ToolTip", "ToolTip", GetType(String), "Properties", "GenICam ToolTip", mySelectedNode.ToolTip)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("Description", "Description", GetType(String), "Properties", "GenICam Description", mySelectedNode.Description)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("Event ID", "Event ID", GetType(String), "Properties", "GenICam Event ID", mySelectedNode.EventID)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("IsStreamable", "IsStreamable", GetType(String), "Properties", "GenICam IsStreamable", mySelectedNode.IsStreamable.ToString)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("Node type", "Node type", GetType(String), "Properties", "GenICam Node Type", mySelectedNode.NodeType.ToString)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("IsReadable", "IsReadable", GetType(String), "Properties", "GenICam IsReadable", mySelectedNode.IsReadable.ToString)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("IsWritable", "IsWritable", GetType(String), "Properties", "GenICam IsWritable", mySelectedNode.IsWritable.ToString)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("IsImplemented", "IsImplemented", GetType(String), "Properties", "GenICam IsImplemented", mySelectedNode.IsImplemented.ToString)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("IsAvailable", "IsAvailable", GetType(String), "Properties", "GenICam IsAvailable", mySelectedNode.IsAvailable.ToString)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("IsDeprecated", "IsDeprecated", GetType(String), "Properties", "GenICam IsDeprecated", mySelectedNode.IsDeprecated.ToString)
            myPropertyBag.Properties.Add(textProp)

            textProp = New PropertySpec("IsSelector", "IsSelector", GetType(String), "Properties", "GenICam IsSelector", mySelectedNode.IsSelector.ToString)
            myPropertyBag.Properties.Add(textProp)

            ' Value is read only for nodes that report themselves readable; for other nodes the
            ' row is left out rather than read.
            If (mySelectedNode.IsReadable = True) Then
                textProp = New PropertySpec("Value", "Value", GetType(String), "Properties", "GenICam Value", mySelectedNode.Value.ToString)
                myPropertyBag.Properties.Add(textProp)
            End If

            textProp = New PropertySpec("Representation", "Representation", GetType(String), "Properties", "GenICam Representation", mySelectedNode.Representation.ToString)
            myPropertyBag.Properties.Add(textProp)

            ' Unit and DocuURL rows are added only when present, because calling ToString on
            ' Nothing would throw a NullReferenceException.
            If Not (mySelectedNode.Unit Is Nothing) Then
                textProp = New PropertySpec("Unit", "Unit", GetType(String), "Properties", "GenICam Unit", mySelectedNode.Unit.ToString)
                myPropertyBag.Properties.Add(textProp)
            End If

            If Not (mySelectedNode.DocuURL Is Nothing) Then
                textProp = New PropertySpec("DocuURL", "DocuURL", GetType(String), "Properties", "GenICam DocuURL", mySelectedNode.DocuURL.ToString)
                myPropertyBag.Properties.Add(textProp)
            End If

            ' After the common rows, the node type decides which extra rows follow; the types in
            ' the first Case get none.
            Select Case mySelectedNode.NodeType
                'Command, group, selector     
                Case Elvimex_FactoryWrapper.EConfNodeType.Command, Elvimex_FactoryWrapper.EConfNodeType.Category, Elvimex_FactoryWrapper.EConfNodeType.Selector, Elvimex_FactoryWrapper.EConfNodeType.Boolean, _
                    Elvimex_FactoryWrapper.EConfNodeType.BooleanReg, Elvimex_FactoryWrapper.EConfNodeType.EnumReg, Elvimex_FactoryWrapper.EConfNodeType.FloatReg, Elvimex_FactoryWrapper.EConfNodeType.MaskedIntegerReg, _
                    Elvimex_FactoryWrapper.EConfNodeType.StructReg, Elvimex_FactoryWrapper.EConfNodeType.PortReg, Elvimex_FactoryWrapper.EConfNodeType.VendorSpecificFeaturePort, Elvimex_FactoryWrapper.EConfNodeType.Undefined

                ' Plain integer values add their range and step. Min, Max and Inc are read only
                ' for this type and IntegerReg.
                Case Elvimex_FactoryWrapper.EConfNodeType.IntegerValue

                    textProp = New PropertySpec("Min", "Min", GetType(String), "Properties", "GenICam Minimum Value", mySelectedNode.Min.ToString)
                    Me.myPropertyBag.Properties.Add(textProp)

                    textProp = New PropertySpec("Max", "Max", GetType(String), "Properties", "GenICam Maximum Value", mySelectedNode.Max.ToString)
                    Me.myPropertyBag.Properties.Add(textProp)

                    textProp = New PropertySpec("Inc", "Inc", GetType(String), "Properties", "GenICam Increment Value", mySelectedNode.Inc.ToString)
                    Me.myPropertyBag.Properties.Add(textProp)
                ' The node's enum entries are gathered into a collection so that
                ' EnumEntryCollectionConverter can present them as a single expandable row.
                Case Elvimex_FactoryWrapper.EConfNodeType.EnumValue

                    Dim enumCol As EnumEntryCollection
                    enumCol = New EnumEntryCollection

                    For Each E As CNode.IEnumValue In mySelectedNode.EnumValues
                        enumCol.Add(E)
                    Next

                    textProp = New PropertySpec("Enumeration Values", "Enumeration Values", GetType(String), "Properties", "Enumeration Values", enumCol, _
                    "", GetType(EnumEntryCollectionConverter))
                    Me.myPropertyBag.Properties.Add(textProp)
                   
                Case Elvimex_FactoryWrapper.EConfNodeType.BufferReg, Elvimex_FactoryWrapper.EConfNodeType.RawReg, Elvimex_FactoryWrapper.EConfNodeType.StringReg, Elvimex_FactoryWrapper.EConfNodeType.RegisterDescriptionNode
                    ' The address is shown in uppercase hexadecimal with at least two digits:
                    ' address 5 shows as "0x05", and 4096 shows as "0x1000".
                    textProp = New PropertySpec("Address", "Address", GetType(String), "Properties", "GenICam Register Address", "0x" & Convert.ToUInt64(mySelectedNode.Address).ToString("X2"))
                    Me.myPropertyBag.Properties.Add(textProp)

                    ' The length is shown as a plain decimal number.
                    textProp = New PropertySpec("Length", "Length", GetType(String), "Properties", "GenICam Register Length", Convert.ToUInt64(mySelectedNode.Length).ToString())
                    Me.myPropertyBag.Properties.Add(textProp)


                ' Integer registers get the same range rows as IntegerValue, plus how the value is
                ' meant to be displayed.
                Case Elvimex_FactoryWrapper.EConfNodeType.IntegerReg

                    textProp = New PropertySpec("Min", "Min", GetType(String), "Properties", "GenICam Minimum Value", mySelectedNode.Min.ToString)
                    Me.myPropertyBag.Properties.Add(textProp)

                    textProp = New PropertySpec("Max", "Max", GetType(String), "Properties", "GenICam Maximum Value", mySelectedNode.Max.ToString)
                    Me.myPropertyBag.Properties.Add(textProp)

                    textProp = New PropertySpec("Inc", "Inc", GetType(String), "Properties", "GenICam Increment Value", mySelectedNode.Inc.ToString)
                    Me.myPropertyBag.Properties.Add(textProp)

                    textProp = New PropertySpec("DisplayNotation", "DisplayNotation", GetType(String), "Properties", "GenICam Display Notation", mySelectedNode.DisplayNotation.ToString)
                    Me.myPropertyBag.Properties.Add(textProp)

                    textProp = New PropertySpec("DisplayPrecision", "DisplayPrecision", GetType(String), "Properties", "GenICam Display Precision", mySelectedNode.DisplayPrecision.ToString)
                    Me.myPropertyBag.Properties.Add(textProp)

                ' Any node type not listed above adds no extra rows.
                Case Else

            End Select


        End If
        ' SelectedObjects takes an array, so the single bag is wrapped in a one-item list.
        values = New ArrayList
        values.Add(Me.myPropertyBag)

        ' The guard skips the hand-off when the designer-created grid is not present.
        If Not (Me.NodeInfoPropertyGridEx Is Nothing) Then
            NodeInfoPropertyGridEx.SelectedObjects = values.ToArray
        End If
  
    End Sub
    ''' <summary>
    ''' A spec built without a default value leaves e.Value untouched, so that row shows whatever
    ''' the event arguments held.
    ''' </summary>
    Private Sub bag_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
        ' Set the Value of the property from the Property's 
        ' DefaultValue in the PropertySpec
        If (Not (e.Property.DefaultValue Is Nothing)) Then
            e.Value = e.Property.DefaultValue
        End If

    End Sub

    Private Sub bag_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)

    End Sub

    ''' <summary>
    ''' The form is hidden first whatever the reason. Only a user close is cancelled, so the form
    ''' survives to be shown again. Other closes, such as the application exiting, go ahead. The
    ''' owner is told in either case.
    ''' </summary>
    Private Sub NodeInfoForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Me.Hide()
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
        End If
        myOwner.SetNodeInfoFormState(False)
    End Sub

End Class
End Namespace
