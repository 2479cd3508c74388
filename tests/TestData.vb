''' <summary>The office of the tests: two customers, two employees, their files and the lists.</summary>
Public Module TestData
    ''' <summary>
    ''' Account numbers are zero-padded to 16 characters and file numbers to 25, with formatted
    ''' forms beside them; for example, account 123 and file 77 give "123/77". Rows with Tax_Year
    ''' '0002' are the customers and rows with '0001' the employees. File 79 names file 77 as its
    ''' main file, and file 78 is closed. Each DocSubSubject row refers to a DocSubject code in its
    ''' first column.
    ''' </summary>
    Public Const Office As String = "
INSERT INTO THA001_Av (Tax_Year, System_No, Account_No, FrmtAccountNo, Name_009, Prcnt_Price) VALUES
 ('0002', '00001', '0000000000000123', '123', 'כהן משה', 300),
 ('0002', '00001', '0000000000000456', '456', 'לוי דנה', 250),
 ('0001', '00001', '0000000000000001', '1', 'עורך דין', 400),
 ('0001', '00001', '0000000000000002', '2', 'מתמחה', 150);
INSERT INTO TLA011_File (File_No, System_No_001, Account_No_001, FrmtFileNo, Description, Prcnt_Price, MainFile_No, Closed, CivilCase_No, Policy_No, Claim_No) VALUES
 ('0000000000000000000000077', '00001', '0000000000000123', '123/77', 'תביעה', 350, '', 0, '1234-05-20', 'P-9', 'C-4'),
 ('0000000000000000000000078', '00001', '0000000000000123', '123/78', 'חוזה', NULL, '', 1, NULL, NULL, NULL),
 ('0000000000000000000000079', '00001', '0000000000000123', '123/79', 'ערעור', NULL, '0000000000000000000000077', 0, NULL, NULL, NULL),
 ('0000000000000000000000090', '00001', '0000000000000456', '456/90', 'ירושה', NULL, '', 0, NULL, NULL, NULL);
INSERT INTO DocType VALUES ('מכתב'), ('כתב תביעה');
INSERT INTO DocSubject VALUES ('01', 'התכתבות'), ('02', 'בית משפט');
INSERT INTO DocSubSubject VALUES ('01', 'לקוח'), ('01', 'צד שכנגד'), ('02', 'דיון');
"
End Module
