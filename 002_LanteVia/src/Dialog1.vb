''' <summary>
''' Window that Updater shows as a progress notice during update checks.
''' </summary>
Friend Class Dialog1
End Class
