Namespace Api
	''' <summary>The outside services that the program asks over HTTP.</summary>
	Public Enum ApiHost
		OpenStreetMap = 1
	End Enum
End Namespace
