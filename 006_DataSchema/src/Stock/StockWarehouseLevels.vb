Namespace Stock
''' <summary>
''' STOCK_WAREHOUSE_LEVELS(stockno, edate): one row per warehouse for the stock item in its main
''' unit, valued as at edate from its stdetail movements the way melredor's
''' StockValueAtDate.Calculate values a level row: on hand in eaches per warehouse
''' (StMasterStatic.Calculate_StockOnHand; 0 for non-stock, service and discount items) and the
''' average cost per each over all warehouses (Stmaster.Calculate_AverageCostPrice_Advanced).
''' Registered with the stdetail definition, so CreateDB and Sync create or alter it.
''' </summary>
Friend Module StockWarehouseLevels
    Friend Const Procedure As String = "CREATE OR ALTER PROCEDURE STOCK_WAREHOUSE_LEVELS (ASTOCKNO INTEGER, EDATE DATE)
RETURNS (STOCKNO INTEGER, STCODE VARCHAR(50), DESCRIPTION1 VARCHAR(255), WAREHOUSENO INTEGER, UNITNO INTEGER,
  UNIT_QUANTITY NUMERIC(18,6), QUANTITY_ON_HAND NUMERIC(18,4), EACH_QUANTITY_ON_HAND NUMERIC(18,4),
  AVGCOST NUMERIC(18,4), AVGCOST_STOCKVALUE NUMERIC(18,2))
AS
DECLARE NOSTOCK SMALLINT;
DECLARE NOCOST SMALLINT;
DECLARE TRADEIN SMALLINT;
DECLARE QTY NUMERIC(18,4);
DECLARE UQ NUMERIC(18,6);
DECLARE COST NUMERIC(18,4);
DECLARE MODULE VARCHAR(255);
DECLARE QX DOUBLE PRECISION;
DECLARE LI DOUBLE PRECISION;
DECLARE SOH DOUBLE PRECISION = 0;
DECLARE AVGC DOUBLE PRECISION = 0;
DECLARE MAXCOST DOUBLE PRECISION;
BEGIN
  SELECT s.stockno, s.stcode, s.description1, s.main_unitno, u.unit_quantity,
    iif(s.nsiitem = 1 OR s.serviceitem = 1 OR s.is_discount = 1, 1, 0), iif(s.nsiitem = 1 OR s.serviceitem = 1, 1, 0), coalesce(s.is_trade_in, 0)
  FROM stmaster s JOIN stock_unit_price u ON u.priceno = s.main_unitno
  WHERE s.stockno = :ASTOCKNO
  INTO :STOCKNO, :STCODE, :DESCRIPTION1, :UNITNO, :UNIT_QUANTITY, :NOSTOCK, :NOCOST, :TRADEIN;
  IF (STOCKNO IS NULL) THEN EXIT;

  -- Replays the movements: only incoming rows move the average, weighted by the stock on hand
  -- before the row (negative counts as none); it resets where stock lands on zero, and is capped
  -- at the highest incoming cost.
  FOR SELECT d.qty, u.unit_quantity, d.costprice, coalesce(d.module, '')
    FROM stdetail d JOIN stock_unit_price u ON u.priceno = d.unitno
    WHERE d.stockno = :ASTOCKNO AND d.qty <> 0 AND d.stdate <= :EDATE
    ORDER BY d.stdate, d.auditno, d.detailno
    INTO :QTY, :UQ, :COST, :MODULE DO
  BEGIN
    QX = cast(QTY AS DOUBLE PRECISION) * UQ;
    IF (TRADEIN = 1 OR (QTY > 0 AND MODULE <> 'CRN') OR MODULE IN ('RTS', 'BOM', 'SADJ')) THEN
    BEGIN
      LI = cast(abs(COST) AS DOUBLE PRECISION) * QTY;
      IF (round(SOH + QX, 2) = 0) THEN AVGC = LI / QX;
      ELSE IF (SOH + QX < 0) THEN
      BEGIN
        IF (QX > 0) THEN AVGC = LI / QX;
      END
      ELSE AVGC = (AVGC * maxvalue(SOH, 0) + LI) / (maxvalue(SOH, 0) + QX);
      IF (QX > 0 AND (MAXCOST IS NULL OR LI / QX > MAXCOST)) THEN MAXCOST = LI / QX;
    END
    SOH = SOH + QX;
  END
  IF (MAXCOST IS NULL OR NOCOST = 1) THEN AVGC = 0;
  ELSE IF (AVGC > MAXCOST) THEN AVGC = MAXCOST;
  AVGCOST = maxvalue(round(AVGC, 4), 0);

  FOR SELECT warehouseno FROM stock_warehouse ORDER BY warehouseno INTO :WAREHOUSENO DO
  BEGIN
    EACH_QUANTITY_ON_HAND = 0;
    IF (NOSTOCK = 0) THEN
      SELECT round(coalesce(sum(cast(d.qty AS DOUBLE PRECISION) * cast(u.unit_quantity AS DOUBLE PRECISION)), 0), 4)
      FROM stdetail d JOIN stock_unit_price u ON u.priceno = d.unitno
      WHERE d.stockno = :ASTOCKNO AND d.warehouseno = :WAREHOUSENO AND d.stdate <= :EDATE
      INTO :EACH_QUANTITY_ON_HAND;
    QUANTITY_ON_HAND = round(cast(EACH_QUANTITY_ON_HAND AS DOUBLE PRECISION) / UNIT_QUANTITY, 4);
    AVGCOST_STOCKVALUE = round(cast(AVGCOST AS DOUBLE PRECISION) * EACH_QUANTITY_ON_HAND, 2);
    SUSPEND;
  END
END"
End Module
End Namespace
