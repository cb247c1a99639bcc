''' <summary>
''' Handler signature receiving the DataTableSelect sender and its row-selection-changing arguments.
''' </summary>
Public Delegate Sub DataRowSelectChangingHandler(sender As DataTableSelect, args As DataRowSelectChangingEventArgs)
