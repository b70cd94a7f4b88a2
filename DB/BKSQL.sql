-- BKSQL: the kiosk's database (SQLite). Schema only. Dates are text (yyyy/MM/dd).
-- Menu
CREATE TABLE IF NOT EXISTS MENUTYPE (TypeNo INTEGER PRIMARY KEY, TypeName TEXT, Remark TEXT,
  Price1Cap TEXT, Price2Cap TEXT, Price3Cap TEXT, Discount INTEGER);
CREATE TABLE IF NOT EXISTS MENUITEM (RNo INTEGER PRIMARY KEY, TypeNo INTEGER, ItemNo INTEGER,
  ItemName TEXT, ItemType TEXT, Price1 REAL, Price2 REAL, Price3 REAL, Price4 REAL, Price5 REAL,
  KPType TEXT, OpenCode TEXT, ImgFile TEXT, ItemCode TEXT, AvailQty INTEGER, AvailTime TEXT,
  CtrlFlag TEXT, Remark TEXT);
CREATE TABLE IF NOT EXISTS MENUNOTE (RNo INTEGER PRIMARY KEY, TypeNo INTEGER, ListNo INTEGER,
  ItemNote TEXT, FileDate TEXT, UpdDate TEXT, Remark TEXT);
-- Tables
CREATE TABLE IF NOT EXISTS TBLAREA (AreaNo INTEGER PRIMARY KEY, AreaName TEXT);
CREATE TABLE IF NOT EXISTS TBLINFO (AreaNo INTEGER, TblNo INTEGER, TblName TEXT, TblType TEXT);
-- Orders and checks
CREATE TABLE IF NOT EXISTS ORDERH (OPDate TEXT, OrderPID TEXT, OrderDate TEXT, AreaNo INTEGER,
  TblNo INTEGER, TblName TEXT, TblSeq INTEGER, OrderAmt REAL, CheckNo TEXT, BillTime TEXT,
  CustTotal INTEGER, CustCount01 INTEGER, CustCount02 INTEGER, CustCount03 INTEGER,
  CustCount04 INTEGER, ServID TEXT, POSID TEXT, StoreID TEXT, Remark TEXT, UserID TEXT);
CREATE TABLE IF NOT EXISTS ORDERI (OPDate TEXT, OrderPID TEXT, OrderDate TEXT, OrderTime TEXT,
  TblName TEXT, TblSeq INTEGER, TypeNo INTEGER, ListNo INTEGER, ItemName TEXT, ItemType TEXT,
  Price REAL, Qty REAL, Amt REAL, PriceType TEXT, PriceCap TEXT, KPort TEXT, POSID TEXT,
  DelMark TEXT, KPMark TEXT, StoreID TEXT, ItemCode TEXT, OrderUserID TEXT, RefCheckNo TEXT,
  KSMark TEXT, ServType TEXT, RefKPType TEXT, Remark TEXT);
CREATE TABLE IF NOT EXISTS OCHECK (OPDate TEXT, CheckDate TEXT, ShiftID TEXT, ShiftName TEXT,
  CheckNo TEXT, BillTime TEXT, OrderAmt REAL, Service REAL, Discount REAL, Tax REAL,
  CheckAmt REAL, CashAmt REAL, PayType TEXT, CustNo TEXT, VIPNO TEXT, CustTotal INTEGER,
  CustCount01 INTEGER, CustCount02 INTEGER, CustCount03 INTEGER, CustCount04 INTEGER,
  ServID TEXT, POSID TEXT, DelMark TEXT, StoreID TEXT, RoomAmt REAL, MiscAmt REAL,
  DeductAmt REAL, PayAmt1 REAL, PayAmt2 REAL, PayAmt3 REAL, PayAmt4 REAL, DOAmt REAL,
  PrePayAmt REAL, Remark TEXT, UserID TEXT);
-- Invoices
CREATE TABLE IF NOT EXISTS INVOICE (RNo INTEGER PRIMARY KEY, InvNo TEXT, CheckNo TEXT,
  InvDate TEXT, InvMonth TEXT, StoreID TEXT, UserID TEXT, POSID TEXT, BNo TEXT, SCharge REAL,
  InvAmt REAL, InvType TEXT, Remark TEXT, CardType TEXT, OPDate TEXT);
CREATE TABLE IF NOT EXISTS INVE (POSID TEXT, OPDate TEXT, InvNo TEXT, StoreID TEXT, Remark TEXT,
  ListNo INTEGER, LineType TEXT, LineText TEXT);
-- Pre-orders
CREATE TABLE IF NOT EXISTS PO_H (OrderNo TEXT PRIMARY KEY, ShipDate TEXT, CustName TEXT,
  VIPNo TEXT, ShipCustName TEXT, Status TEXT, Tel1 TEXT, Tel2 TEXT, PayedAmt REAL, Amt REAL,
  MiscAmt REAL, Discount TEXT, PayType TEXT, UBNo TEXT, Remark TEXT);
CREATE TABLE IF NOT EXISTS PO_I (OrderNo TEXT, ListNo INTEGER, TypeNo INTEGER, ItemName TEXT,
  PriceType TEXT, PriceCap TEXT, ItemType TEXT, KPType TEXT, ItemCode TEXT, Qty REAL,
  Price REAL, Amt REAL, Remark TEXT);
-- FitsConnection: parameters (Param/GetParamValue/SetParamValue), codes (GetCodeDscp),
-- counters per key and day (GetNextXXNo)
CREATE TABLE IF NOT EXISTS PARAM (ParamName TEXT PRIMARY KEY, ParamValue TEXT);
CREATE TABLE IF NOT EXISTS CODES (CodeKind TEXT, CodeNo TEXT, CodeDscp TEXT,
  PRIMARY KEY (CodeKind, CodeNo));
CREATE TABLE IF NOT EXISTS NEXTNO (NoKey TEXT, NoDate TEXT, LastNo INTEGER,
  PRIMARY KEY (NoKey, NoDate));
