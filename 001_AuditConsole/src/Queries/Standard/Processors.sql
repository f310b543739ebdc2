##TITLE#
Processors
##SQL#
SELECT Asset.[AssetID], Win32_Processor.[Name], Win32_Processor.[Manufacturer],
Win32_Processor.[MaxClockSpeed] AS [Max clock speed MHz]
FROM (Asset INNER JOIN Win32_Processor ON Win32_Processor.AID = Asset.AID)
ORDER BY Asset.[AssetID]
