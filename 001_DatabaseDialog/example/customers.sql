CREATE TABLE Customers (CustomerNo TEXT, Name TEXT, City TEXT, Street TEXT);
INSERT INTO Customers VALUES ('1001', 'Miller Print', 'Springfield', 'Main Street 1');
INSERT INTO Customers VALUES ('1002', 'Miller Paper', 'Shelbyville', 'Oak Road 7');
INSERT INTO Customers VALUES ('1003', 'Hansen Office', 'Springfield', 'Elm Street 12');
INSERT INTO Customers VALUES ('1004', 'Smith Supplies', 'Capital City', 'Harbour Lane 3');
