Partial Class Criteria

End Class
