' SaveValues walks the last values cached by bus address and by key and finds each one's tree node
' through the shared lookups. It saves a value as an instrument value when the node is checked.
' Values found by bus address also go to every Visit listed for that instrument ID. Values found
' by key are saved only for non-digital nodes. Entries without a matching node are skipped.
Imports DaltaNor.clsUSB
Imports zvb
Friend Module basValuesByID
    Sub SaveValues()

        Dim tn As TreeNode = Nothing
        Dim ni As clsNodeInfo

        For Each BusAddress As UShort In PublicDictionariesListsObjects.LastValueByBusID.Keys
            If PublicDictionariesListsObjects.NodesByBusId.ContainsKey(BusAddress) Then
                tn = PublicDictionariesListsObjects.NodesByBusId(BusAddress)
                ni = CType(tn.Tag, clsNodeInfo)
                Dim dblValue As Double = PublicDictionariesListsObjects.LastValueByBusID(BusAddress)
                If ni.InstrumentChecked Then
                    SaveInstrumentValue(ni.ID, dblValue)
                End If
                ' Visits receive the value whether or not the instrument is checked.
                If PublicDictionariesListsObjects.VisitsByInstrumentID.ContainsKey(ni.ID) Then
                    For Each vx As Visit In PublicDictionariesListsObjects.VisitsByInstrumentID(ni.ID)
                        vx.AddInstrumentValue(ni.ID, dblValue)
                    Next
                End If
            End If
        Next
        For Each k As String In PublicDictionariesListsObjects.LastValueByKey.Keys
            If PublicDictionariesListsObjects.LogicWireNodes.ContainsKey(k) Then
                tn = PublicDictionariesListsObjects.LogicWireNodes(k)
                ni = CType(tn.Tag, clsNodeInfo)
                Dim dblValue As Double = PublicDictionariesListsObjects.LastValueByKey(k)
                ' Digital logic wire values are never saved here.
                If Not ni.Digital Then
                    If ni.InstrumentChecked Then SaveInstrumentValue(ni.ID, dblValue)
                End If
            End If
        Next

    End Sub
End Module
