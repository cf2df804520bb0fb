' Switches off outbound integration activity after a database restore. It deletes the webshop URL
' and one API key, and writes 'False' into each listed autosync and autosend config key. It blanks
' API keys and export/import flags on the site rows and turns off background sync in the link
' settings JSON. It ends by calling the two sync modules' own disable routines.
Imports melredor

Public Class IntegrationsCommon
    Public Shared Sub DisableSyncAfterRestore(ddx As MelreDorContext)
        ddx.runSQL("delete from c_config where ckey='webshop.url'")
        ddx.runSQL("delete from c_config where ckey='integrate.prestashop.apikey'")
        ' UPDATE OR INSERT upserts, so the key ends up as 'False' whether or not the row existed
        ' before.
        ddx.runSQL("UPDATE OR INSERT INTO C_CONFIG (CKEY,CVALUE) VALUES ('integrate.prestashop.autosync','False')")
        ddx.runSQL("UPDATE OR INSERT INTO C_CONFIG (CKEY,CVALUE) VALUES ('integrate.zenriren.autosync','False')")
        ddx.runSQL("UPDATE OR INSERT INTO C_CONFIG (CKEY,CVALUE) VALUES ('integrate.nordenor.autosync','False')")
        ddx.runSQL("UPDATE OR INSERT INTO C_CONFIG (CKEY,CVALUE) VALUES ('integrate.dunlopzone.autosync','False')")
        ddx.runSQL("UPDATE OR INSERT INTO C_CONFIG (CKEY,CVALUE) VALUES ('brisavex.autosync','False')")
        ' There is no WHERE clause, so every site row loses its API key and both transfer flags.
        ddx.runSQL("UPDATE core_prestashop_site set WEBSERVICE_APIKEY=null,DO_EXPORT=0,DO_IMPORT=0")
        ddx.runSQL("UPDATE OR INSERT INTO C_CONFIG (CKEY,CVALUE) VALUES ('integrations.michelin.salesreport.autosend','False')")
        ddx.runSQL("UPDATE OR INSERT INTO C_CONFIG (CKEY,CVALUE) VALUES ('integrations.michelin.customerreport.autosend','False')")
        ddx.runSQL("UPDATE OR INSERT INTO C_CONFIG (CKEY,CVALUE) VALUES ('integrate.dearinventory.autosync','False')")
        ddx.runSQL("UPDATE OR INSERT INTO C_CONFIG (CKEY,CVALUE) VALUES ('integrate.freshdesk.newticket.web_order','False')")
        ddx.runSQL("UPDATE OR INSERT INTO C_CONFIG (CKEY,CVALUE) VALUES ('integrate.freshdesk.salesorder.update','False')")

        ' This is a plain text replace, so only the exact spelling with one space after the colon
        ' changes; "BackgroundSyncEnabled":true written without the space stays enabled.
        Dim sql = <sql>
update core_link_main SET settings_json = REPLACE(settings_json,'"BackgroundSyncEnabled": true','"BackgroundSyncEnabled": false') where settings_json is not null
                  </sql>.Value
        ddx.runSQL(sql)

        Shopify.ShopifySyncAll.DisableAllBackgroundSync(ddx)
        Woocommerce.SyncAll.DisableAllBackgroundSync(ddx)
    End Sub

End Class
