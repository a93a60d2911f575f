-- Creates the knocking-box database. The setup replaces the two file paths below with the ones
-- the user chose, removes the batch separators and runs the script on the master database.
CREATE DATABASE [KnockingBox]
ON (NAME = 'KnockingBox_Data', FILENAME = 'C:\KnockingBox\AddDBFileNameHere.mdf')
LOG ON (NAME = 'KnockingBox_Log', FILENAME = 'C:\KnockingBox\AddDBLogFileNameHere.ldf');
GO
