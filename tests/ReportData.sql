-- Test data: a report of 12 password resets and a report of two portal users with other columns.
CREATE TABLE Resets (UserName NVARCHAR(50), Attempts INT, Score FLOAT);
INSERT INTO Resets VALUES ('user01', 1, 0.5), ('user02', 2, 1.5), ('user03', 3, 2.5), ('user04', 4, 3.5),
    ('user05', 5, 4.5), ('user06', 6, 5.5), ('user07', 7, 6.5), ('user08', 8, 7.5), ('user09', 9, 8.5),
    ('user10', 10, 9.5), ('user11', 11, 10.5), ('user12', 12, NULL);
CREATE TABLE Users (Email NVARCHAR(100), Locked INT);
INSERT INTO Users VALUES ('ann@example.com', 0), ('bob@example.com', 1);
INSERT INTO Reports VALUES (1, 'Reset Attempts', 'Attempts per user', 'SELECT UserName, Attempts, Score FROM Resets'),
    (2, 'Portal Users', 'Users and their lock state', 'SELECT Email, Locked FROM Users');
