SELECT Asset.[AssetID], Asset.[AssetType], Admin.[AuditDateTime]
FROM (Asset LEFT JOIN Admin ON Admin.AID = Asset.AID)
ORDER BY Asset.[AssetID]
