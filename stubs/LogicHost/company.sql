-- Stand-in for the host's company database (SQL Server in the field), as SQLite: the tables and
-- columns that the patch's SQL and the sample print layout name, with sample data.
CREATE TABLE Branch_Mst (Branch_Code INT, Branch_Name VARCHAR(50));
CREATE TABLE bill_ser (series_code INT, series VARCHAR(20), type VARCHAR(5), visible INT, Branch_Code INT,
  store_code INT, Show_In_Chal_SR INT, Stock_Trans INT, order_ INT);
CREATE TABLE bill_ser_fin_year (series_code INT, finyear VARCHAR(10), number INT);
CREATE TABLE Rpt_Cfg (Rpt_Code INTEGER PRIMARY KEY, Rpt_Name VARCHAR(50), Rpt_Category VARCHAR(20), Branch_Code INT,
  General_1 VARCHAR(50), Number INT, Page_Length INT);
CREATE TABLE RptColumns (Rpt_Columns_Code INTEGER PRIMARY KEY, Rpt_Category VARCHAR(20), DEFA_NAME VARCHAR(50));
CREATE TABLE RptRequiredColumns (COLUMN_CODE INTEGER PRIMARY KEY, Rpt_Code INT, Rpt_Columns_Code INT,
  DEFA_NAME VARCHAR(50), Col_Caption VARCHAR(50), Col_Width INT);
CREATE TABLE RptHFColumns (Field_Code INTEGER PRIMARY KEY, Rpt_Category VARCHAR(20), Field_Name VARCHAR(50));
CREATE TABLE RptHeadfootcols (Field_Code INT, Rpt_Code INT, Field_Len INT, Field_Dec INT);
CREATE TABLE Tax_Regions (Tax_Reg_Code INT, Tax_Reg_Name VARCHAR(50), GST_Type INT);
CREATE TABLE Foot_Total_Details (Series_Code INT, TaxRegCode INT, Commission_As VARCHAR(30), RDF_As VARCHAR(30),
  Scheme_Unit_As VARCHAR(30), Scheme_Rs_As VARCHAR(30), Tax1_As VARCHAR(30), Tax3_As VARCHAR(30));
CREATE TABLE ser_defaults (Rpt_Code INT, Comp_Code VARCHAR(50), Godown_Code VARCHAR(50), Remarks_1 VARCHAR(50),
  Remarks_2 VARCHAR(50), Remarks_3 VARCHAR(50), Default_Print_Type INT, Default_Price_List VARCHAR(50),
  Cust_Codes_For_Cash_Cust VARCHAR(50), Default_Printing_List VARCHAR(100), Default_Account_Groups VARCHAR(50),
  Profit_Settings VARCHAR(50), Barcode_Qty_Seperator VARCHAR(5), Default_Item_Groups VARCHAR(50),
  Default_Lot_PreFix VARCHAR(10), Default_Tax_Type_Codes VARCHAR(50));

INSERT INTO Branch_Mst VALUES (1, 'MAIN BRANCH'), (2, 'CITY BRANCH');
INSERT INTO bill_ser VALUES
  (1, 'SB', 'SL', 1, 1, 1, 0, 0, 1), (2, 'SRB', 'SR', 1, 1, 1, 0, 0, 2), (3, 'DC', 'CH', 1, 1, 1, 0, 0, 3),
  (4, 'DCR', 'CH', 1, 1, 1, 1, 0, 4), (5, 'SB-OLD', 'SL', 0, 1, 1, 0, 0, 5), (6, 'ST', 'SL', 1, 1, 1, 0, 1, 6),
  (7, 'CSB', 'SL', 1, 2, 2, 0, 0, 1), (8, 'CSR', 'SR', 1, 2, 2, 0, 0, 2);
INSERT INTO bill_ser_fin_year VALUES (1, '2017-2018', 1), (2, '2017-2018', 1), (3, '2017-2018', 1),
  (4, '2017-2018', 1), (5, '2017-2018', 1), (6, '2017-2018', 1), (7, '2017-2018', 1), (8, '2017-2018', 1);
INSERT INTO Rpt_Cfg VALUES (1, 'SB', 'SALE', 1, '', 0, 0), (2, 'SRB', 'SALE', 1, '', 0, 0), (3, 'DC', 'SALE', 1, '', 0, 0),
  (4, 'DCR', 'SALE', 1, '', 0, 0), (5, 'SB-OLD', 'SALE', 1, '', 0, 0), (6, 'ST', 'SALE', 1, '', 0, 0),
  (7, 'CSB', 'SALE', 2, '', 0, 0), (8, 'CSR', 'SALE', 2, '', 0, 0), (9, 'STANDARD BILL', 'SALE-PRIN', 1, '', 0, 66);
INSERT INTO RptColumns VALUES (1, 'SALE', 'ITEM_NAME'), (2, 'SALE', 'QTY'), (3, 'SALE', 'RATE'), (4, 'SALE', 'HSN_CODE'),
  (5, 'SALE', 'CGST_AMT'), (6, 'SALE', 'SGST_AMT'), (7, 'SALE', 'IGST_AMT');
INSERT INTO RptHFColumns VALUES (1, 'SALE', 'BILL_NO'), (2, 'SALE', 'BILL_DATE'), (3, 'SALE', 'PARTY_GSTIN');
INSERT INTO Tax_Regions VALUES (1, 'LOCAL', 1), (2, 'INTER STATE', 2), (3, 'EXEMPT', 0);
INSERT INTO ser_defaults VALUES (1, ' ', ' ', ' ', ' ', ' ', 9, ' ', ' ', '9', ' ', ' ', ' ', '|0', ' ', ' '),
  (2, ' ', ' ', ' ', ' ', ' ', 9, ' ', ' ', ' ', ' ', ' ', ' ', '|0', ' ', ' ');
