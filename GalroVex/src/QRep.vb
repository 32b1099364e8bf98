''' <summary>One entry of the quick-repertory list qItem: whether it is highlighted or selected.</summary>
Friend Structure QRep
    Dim Highlight As Boolean
    Dim Selected As Boolean
End Structure
