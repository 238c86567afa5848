-- The tables, view and procedure the code reads and writes, for SQLite (through stubs/SqlClient).
-- Identity ids are INTEGER PRIMARY KEY; text compares without regard to case, as on SQL Server;
-- dates are ISO text ('yyyy-MM-dd HH:mm:ss'), bits 0/1.

-- Report manager
CREATE TABLE tblReport (ReportID INTEGER PRIMARY KEY, FileName TEXT COLLATE NOCASE, Description TEXT COLLATE NOCASE,
  ReportGroup TEXT COLLATE NOCASE, Comment TEXT COLLATE NOCASE);
CREATE TABLE tblReportGroup (ReportGroup TEXT COLLATE NOCASE, Display BIT);
CREATE TABLE tblMyReports (ReportID INT, FileName TEXT COLLATE NOCASE, UserName TEXT COLLATE NOCASE, Description TEXT COLLATE NOCASE);
CREATE TABLE tblReportDet (ReportID INT, SortSelect TEXT COLLATE NOCASE, DataType TEXT COLLATE NOCASE, DisplayName TEXT COLLATE NOCASE,
  FieldName TEXT COLLATE NOCASE, ComboValue TEXT COLLATE NOCASE, DefaultValue TEXT COLLATE NOCASE);
CREATE TABLE tblReportUse (ReportUseID INTEGER PRIMARY KEY, ReportID INT, UserID TEXT COLLATE NOCASE, MachineName TEXT COLLATE NOCASE,
  LastRun DATETIME, FriendlyName TEXT COLLATE NOCASE);
CREATE TABLE tblReportUseParameter (ReportUseID INT, ParameterName TEXT COLLATE NOCASE, ParameterValue TEXT COLLATE NOCASE);
CREATE TABLE tblReportUseTable (ReportUseID INT, ReportID INT, TableID INT);
CREATE TABLE tblReportUseTableSelect (ReportUseID INT, TableSelectID INT, TableID INT);
CREATE TABLE tblReportOptions (ReportOptionsID INTEGER PRIMARY KEY, ReportID INT, UserID TEXT COLLATE NOCASE, MachineName TEXT COLLATE NOCASE,
  Created DATETIME DEFAULT (strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime')), FriendlyName TEXT COLLATE NOCASE);
CREATE TABLE tblReportOptionsDet (ReportOptionsID INT, TableSelectID INT);
CREATE TABLE tblTable (TableID INTEGER PRIMARY KEY, BaseTable TEXT COLLATE NOCASE, FriendlyName TEXT COLLATE NOCASE);
CREATE TABLE tblTableField (TableFieldID INTEGER PRIMARY KEY, TableID INT, FieldName TEXT COLLATE NOCASE, FriendlyName TEXT COLLATE NOCASE,
  FieldType TEXT COLLATE NOCASE, AllowRange BIT NOT NULL DEFAULT 0, SelectSQL TEXT COLLATE NOCASE);
CREATE TABLE tblTableSelect (TableSelectID INTEGER PRIMARY KEY, TableID INT, UserID TEXT COLLATE NOCASE, FriendlyName TEXT COLLATE NOCASE,
  SelectSQL TEXT COLLATE NOCASE, FriendlySelectSQL TEXT COLLATE NOCASE, Private BIT DEFAULT 0);
CREATE TABLE tblTableSelectField (TableSelectFieldID INTEGER PRIMARY KEY, TableSelectID INT, FieldID INT, SelectSQL TEXT COLLATE NOCASE,
  FriendlySelectSQL TEXT COLLATE NOCASE);
CREATE TABLE tblTableSelectFieldDet (TableSelectFieldDetID INTEGER PRIMARY KEY, TableSelectID INT, FieldID INT, FieldValue TEXT COLLATE NOCASE,
  FriendlyFieldValue TEXT COLLATE NOCASE, FieldValue2 TEXT COLLATE NOCASE, FriendlyFieldValue2 TEXT COLLATE NOCASE, Operator TEXT COLLATE NOCASE);
CREATE TABLE tblWebDocument (WebDocumentID INTEGER PRIMARY KEY, WebDocumentType TEXT COLLATE NOCASE, EntityRef TEXT COLLATE NOCASE, EntityID INT,
  FileName TEXT COLLATE NOCASE, FileExtension TEXT COLLATE NOCASE, EntityType TEXT COLLATE NOCASE, FileType TEXT COLLATE NOCASE,
  UserName TEXT COLLATE NOCASE, UploadDate DATETIME, Comment TEXT COLLATE NOCASE, BinaryData BLOB);
CREATE TABLE tblFoodBank (Name TEXT COLLATE NOCASE, ARStatementsFile TEXT COLLATE NOCASE, CreditApplyPrompt BIT);

-- Business tables
CREATE TABLE tblAgency (AgencyID INTEGER PRIMARY KEY, AgencyRef TEXT COLLATE NOCASE, AgencyName TEXT COLLATE NOCASE, Balance MONEY,
  GetStatements BIT, ParentAgencyID INT);
CREATE TABLE tblDonor (DonorID INTEGER PRIMARY KEY, DonorRef TEXT COLLATE NOCASE, DonorName TEXT COLLATE NOCASE);
CREATE TABLE tblOrder (OrderID INTEGER PRIMARY KEY, OrderRef TEXT COLLATE NOCASE, AgencyID INT, WarehouseID INT, PickedUp BIT,
  PickupDate DATETIME, ConfirmedDate DATETIME, SumSFee MONEY, SumPCost MONEY, SumMiscCost MONEY);
CREATE TABLE tblOrderDet (OrderDetID INTEGER PRIMARY KEY, OrderID INT, ProductID INT);
CREATE TABLE tblOrderDetAudit (OrderDetAuditID INTEGER PRIMARY KEY, OrderDetID INT, ChangeDate DATETIME, AfterConfirmed BIT,
  QuantityBefore DECIMAL, QuantityAfter DECIMAL, SumWeightBefore DECIMAL, SumWeightAfter DECIMAL,
  SumPCostBefore MONEY, SumPCostAfter MONEY, SumSFeeBefore MONEY, SumSFeeAfter MONEY);
CREATE TABLE tblOrderDetGrant (OrderID INT, GrantID INT, CostType TEXT COLLATE NOCASE, Applied MONEY);
CREATE TABLE tblOrderMiscGrant (OrderID INT, GrantID INT, Applied MONEY);
CREATE TABLE tblOrderPayments (OrderID INT, PayDate DATETIME, CheckNo TEXT COLLATE NOCASE, Amount MONEY);
CREATE TABLE tblLog (LogID INTEGER PRIMARY KEY, LogRef TEXT COLLATE NOCASE, DonorID INT, WarehouseID INT, LogType TEXT COLLATE NOCASE);
CREATE TABLE tblLogDet (LogID INT, ProductID INT, ProductCatID INT, ReceivedDate DATETIME, QuantityRequested DECIMAL, QuantityReceived DECIMAL,
  ReceivedWeight DECIMAL, Weight DECIMAL, DonorValue MONEY, DVPerPound MONEY);
CREATE TABLE tblLogDetDet (LogID INT, ProductID INT, ProductCatID INT, OrderDetID INT, Quantity DECIMAL, Weight DECIMAL, PickedUp DATETIME);
CREATE TABLE tblLogAdjust (LogAdjustID INTEGER PRIMARY KEY, LogID INT, WarehouseID INT, ProductID INT, ProductCatID INT, TransDate DATETIME,
  AdjQty DECIMAL, AdjWeight DECIMAL, AdjReasonID TEXT COLLATE NOCASE);
CREATE TABLE tblProductCat (ProductCatID INTEGER PRIMARY KEY, UseDVPerPound BIT);

-- Daldatec work file
CREATE TABLE tblInventoryReports (UserName TEXT COLLATE NOCASE, RecordDescription TEXT COLLATE NOCASE, RecordType TEXT COLLATE NOCASE,
  TransactionDate DATETIME, AgencyID INT, OrderID INT, GrantID INT, CheckNo TEXT COLLATE NOCASE, LogID INT, LogAdjustID INT,
  OrderDetAuditID INT, WarehouseID INT, ProductID INT, PeriodReceiptQty DECIMAL, PeriodReceiptLBS DECIMAL, PeriodReceiptDV MONEY,
  CurrentQty DECIMAL, CurrentLBS DECIMAL, CurrentDV MONEY, PriorReceiptQty DECIMAL, PriorReceiptLBS DECIMAL, PriorAdjustQty DECIMAL,
  PriorAdjustLBS DECIMAL, PeriodAdjustQty DECIMAL, PeriodAdjustLBS DECIMAL, PriorShipQty DECIMAL, PriorShipLBS DECIMAL,
  PeriodShipQty DECIMAL, PeriodShipLBS DECIMAL);

-- What each order took from the logs, valued like the stock in hand.
CREATE VIEW qryOrderDetULog AS
SELECT tblOrderDet.OrderID, tblLogDetDet.ProductID, SUM(tblLogDetDet.Quantity) AS SumQuantity,
  SUM(tblLogDetDet.Quantity * tblLogDetDet.Weight) AS SumWeight,
  SUM(CASE WHEN tblProductCat.UseDVPerPound = 0 THEN tblLogDetDet.Quantity * tblLogDet.DonorValue
      ELSE tblLogDetDet.Quantity * tblLogDetDet.Weight * tblLogDet.DVPerPound END) AS TotalDonorValue
FROM tblOrderDet INNER JOIN tblLogDetDet ON tblLogDetDet.OrderDetID = tblOrderDet.OrderDetID
  INNER JOIN tblLogDet ON tblLogDet.LogID = tblLogDetDet.LogID AND tblLogDet.ProductID = tblLogDetDet.ProductID
    AND tblLogDet.ProductCatID = tblLogDetDet.ProductCatID
  INNER JOIN tblProductCat ON tblProductCat.ProductCatID = tblLogDetDet.ProductCatID
GROUP BY tblOrderDet.OrderID, tblLogDetDet.ProductID;

-- Grid control (002)
CREATE TABLE tblRClickMenuGroup (RClickMenuGroupID INTEGER PRIMARY KEY, RClickMenuGroupName TEXT COLLATE NOCASE);
CREATE TABLE tblRClickMenuDet (RClickMenuDetID INTEGER PRIMARY KEY, RClickMenuGroupID INT, Priority INT, RClickMenuText TEXT COLLATE NOCASE,
  RClickMenuTag TEXT COLLATE NOCASE, ReportName TEXT COLLATE NOCASE, FromTable TEXT COLLATE NOCASE);
CREATE TABLE tblQueryTemplate (QueryTemplateID INTEGER PRIMARY KEY, QueryDisplayName TEXT COLLATE NOCASE);
CREATE TABLE tblUserQuery (UserQueryID INTEGER PRIMARY KEY, QueryTemplateID INT);

-- SYS database: the menus granted to each user, and the stored procedures that EXEC runs
-- (one statement each, its ? marks bound in order to the EXEC arguments).
CREATE TABLE tblUserMenu (UserName TEXT COLLATE NOCASE, MenuName TEXT COLLATE NOCASE);
CREATE TABLE tblProcedure (ProcedureName TEXT COLLATE NOCASE PRIMARY KEY, Statement TEXT);
INSERT INTO tblProcedure VALUES ('procGetPermission', 'SELECT MenuName FROM tblUserMenu WHERE MenuName = ? AND UserName = ?');
