Partial Class CheckedInAssets
End Class
