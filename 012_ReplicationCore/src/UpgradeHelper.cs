/*
 * Runs post-upgrade maintenance and rewrites ID-valued configuration settings into the new ID
 * form. AfterFinalizeMaintenance empties the GL summary tables and fills GL_SUMMARY_PENDING with
 * one row per distinct gldate in gldetail. It then sets a missing STDETAIL.c_created from stdate
 * and refreshes the statistics of every index. UpdateConfig rebases setting values through
 * LongIDHelper.fromV2 with the given server number.
 */
using System;
using AppCore;
using melredor;
using FirebirdSql.Data.FirebirdClient;
using Microsoft.VisualBasic;

namespace ReplicationCore
{
  public class UpgradeHelper
  {
    public static void AfterFinalizeMaintenance(MelreDorContext ddx)
    {

      ddx.runSQL("DELETE FROM GL_SUMMARY_DAY");
      ddx.runSQL("DELETE FROM GL_SUMMARY_MONTH");
      ddx.runSQL("DELETE FROM GL_SUMMARY_PENDING");
      ddx.runSQL("INSERT INTO GL_SUMMARY_PENDING (gldate) SELECT gldate from gldetail group by gldate");

      ddx.runSQL("UPDATE STDETAIL SET c_created = stdate WHERE c_created is null");

      try
      {
        // Runs SET STATISTICS for each index listed in RDB$INDICES. A Firebird error here is
        // swallowed, so maintenance still counts as finished.
        ddx.runSQL("EXECUTE BLOCK AS\r\ndeclare variable index_name VARCHAR(31);\r\nBEGIN\r\nfor select RDB$INDEX_NAME from RDB$INDICES into :index_name do\r\nexecute statement 'SET statistics INDEX ' || :index_name || ';';\r\nEND");
      }
      catch (FbException)
      {
      }
    }

    public static void UpdateConfig(MelreDorContext ddx, int ServerNo)
    {
      Action<string> FixConfig_AI = (key) =>
      {
        // The value is read as an int and cast to long before rebasing. A value of 0 is treated as
        // unset and left untouched.
        int val = ddx.Config.getConfigInt(key);
        if (val != 0)
        ddx.Config.setConfig(key, LongIDHelper.fromV2(ServerNo, (long)val).ToString());
      };

      // Every setting of type AL is rebased, and the named keys below are rebased as well.
      foreach (var k in ddx.Config.GetAllSettings())
      {
        if (k.type==SmartConfig.ConfigSettingTypes.AL)
        FixConfig_AI(k.key);
      }
      FixConfig_AI("tax.system")
      ;
      FixConfig_AI("branch.default")
      ;
      FixConfig_AI("invoice.currency.default")
      ;
      FixConfig_AI("app.currency.default")
      ;
      FixConfig_AI("stock.newitem.supplier")
      ;
      FixConfig_AI("stock.newitem.stockgroup")
      ;
      FixConfig_AI("jobcard.internal.glaccountno")
      ;
      FixConfig_AI("rts.courierexpense.glaccount")
      ;
      FixConfig_AI("quote.report.label.custom")
      ;
      FixConfig_AI("brisavex.publish.pricelist.stocklevels.warehouse")
      ;
      FixConfig_AI("brisavex.share.stocklevels.warehouse")
      ;
      FixConfig_AI("integrate.prestashop.shipping_stockno")
      ;
      FixConfig_AI("integrate.prestashop.discount.stockno")
      ;
      FixConfig_AI("integrate.prestashop.customer.default.rep")
      ;
      FixConfig_AI("integrate.prestashop.customer.default.status2")
      ;
      FixConfig_AI("customer.default.currency")
      ;
      FixConfig_AI("customer.default.salestaxoverrideno")
      ;
      FixConfig_AI("customer.default.paymentterms")
      ;
      FixConfig_AI("stock.warehouse.transfer.transit_warehouseno")
      ;
      // If the default currency is still 0 after the pass above, it is set to the rebased form of
      // ID 1.
      if (ddx.Config.getConfigBigInt("app.currency.default") == 0L)
      {
        ddx.Config.setConfig("app.currency.default", LongIDHelper.fromV2(ServerNo, 1L).ToString());
      }
    }
  }
}
