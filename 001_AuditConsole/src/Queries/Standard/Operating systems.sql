##TITLE#
Operating systems
##SQL#
SELECT Asset.[AssetID], Win32_OperatingSystem.[Caption] AS [Operating system],
Win32_OperatingSystem.[CSDVersion] AS [Service pack], Win32_OperatingSystem.[SerialNumber] AS [Serial number],
Win32_OperatingSystem.[RegisteredUser] AS [Registered user]
FROM (Asset INNER JOIN Win32_OperatingSystem ON Win32_OperatingSystem.AID = Asset.AID)
ORDER BY Asset.[AssetID]
