Partial Class BLMappings

End Class
