Partial Class CheckedOutAssets
End Class
