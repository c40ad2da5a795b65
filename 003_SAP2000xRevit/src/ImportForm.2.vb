Imports SAP2000v16

Partial Class ImportForm

End Class
