-- Coldstrt's database: the program's settings and the retrieval settings of each Belegart (T-SQL).
CREATE TABLE applikation_odwek (viewmode VARCHAR(255) NOT NULL)
GO
CREATE TABLE applikation (Applikationsnr INT NOT NULL PRIMARY KEY, coldgui VARCHAR(255), coldsystem VARCHAR(255))
GO
CREATE TABLE odwek_belegart (Belegart VARCHAR(255) NOT NULL PRIMARY KEY, URL VARCHAR(255), server VARCHAR(255), viewmode VARCHAR(255),
    HOST VARCHAR(255), UVM VARCHAR(255), ZV VARCHAR(255), EDOKAFolder VARCHAR(255))
GO
CREATE PROCEDURE dbo.sp_Migration_ODWEK
    @Belegart VARCHAR(255) = NULL, @Datum DATETIME = NULL, @DokumentID VARCHAR(255) = NULL,
    @ZVnrdot VARCHAR(255) = NULL, @ZVnrdoc VARCHAR(255) = NULL, @ZVnrauf VARCHAR(255) = NULL
AS
SELECT URL, server, viewmode, HOST, UVM, ZV, EDOKAFolder FROM odwek_belegart WHERE Belegart = @Belegart
GO
