-- The Rievocazioni database in MariaDB's dialect; scripts/start.sh loads it afresh at each start.
DROP DATABASE IF EXISTS Rievocazioni;
CREATE DATABASE Rievocazioni;
USE Rievocazioni;

CREATE TABLE tblUtenti (
    Utente VARCHAR(100) PRIMARY KEY,
    Password VARCHAR(100) NOT NULL,
    Cognome VARCHAR(100),
    Nome VARCHAR(100),
    admin BOOLEAN NOT NULL DEFAULT 0
);

CREATE TABLE tblEventi (
    evento VARCHAR(50) PRIMARY KEY,
    TitoloEvento VARCHAR(200),
    Descrizione VARCHAR(1000),
    DataEvento DATETIME NOT NULL,
    Luogo VARCHAR(200),
    Totale INT NOT NULL DEFAULT 0
);

-- One row a user; sp_Eventi adds a column for each event, holding SI, NO, FORSE or nothing.
CREATE TABLE tblUtentiEventi (
    Utente VARCHAR(100) PRIMARY KEY
);

-- A user edits the rows of the users whose padre they are.
CREATE TABLE tblfamiglie (
    padre VARCHAR(100),
    figlio VARCHAR(100),
    PRIMARY KEY (padre, figlio)
);

DELIMITER //

-- CMD 1 adds a user, their row of events and themselves as their own figlio; CMD 3 links padre and figlio.
CREATE PROCEDURE sp_Utenti(CMD INT, NomeUtente VARCHAR(100), cognome VARCHAR(100), nome VARCHAR(100),
                           password VARCHAR(100), admin BOOLEAN, UtenteFiglio VARCHAR(100))
BEGIN
    IF CMD = 1 THEN
        INSERT INTO tblUtenti (Utente, Password, Cognome, Nome, admin) VALUES (NomeUtente, password, cognome, nome, admin);
        INSERT INTO tblUtentiEventi (Utente) VALUES (NomeUtente);
        INSERT INTO tblfamiglie (padre, figlio) VALUES (NomeUtente, NomeUtente);
    ELSEIF CMD = 3 THEN
        INSERT INTO tblfamiglie (padre, figlio) VALUES (NomeUtente, UtenteFiglio);
    END IF;
END //

-- CMD 1 adds an event and its column in tblUtentiEventi.
CREATE PROCEDURE sp_Eventi(CMD INT, Evento VARCHAR(50), Titolo VARCHAR(200), Descrizione VARCHAR(1000),
                           Data DATETIME, Luogo VARCHAR(200))
BEGIN
    IF CMD = 1 THEN
        INSERT INTO tblEventi (evento, TitoloEvento, Descrizione, DataEvento, Luogo) VALUES (Evento, Titolo, Descrizione, Data, Luogo);
        SET @sql = CONCAT('ALTER TABLE tblUtentiEventi ADD COLUMN `', REPLACE(Evento, '`', '``'), '` VARCHAR(5)');
        PREPARE comando FROM @sql;
        EXECUTE comando;
        DEALLOCATE PREPARE comando;
    END IF;
END //

-- Keeps on each event's row the number of SI in its column.
CREATE PROCEDURE sp_TotaliEventi()
BEGIN
    DECLARE fine INT DEFAULT 0;
    DECLARE codice VARCHAR(50);
    DECLARE eventi CURSOR FOR SELECT evento FROM tblEventi;
    DECLARE CONTINUE HANDLER FOR NOT FOUND SET fine = 1;
    OPEN eventi;
    ciclo: LOOP
        FETCH eventi INTO codice;
        IF fine THEN
            LEAVE ciclo;
        END IF;
        SET @sql = CONCAT('UPDATE tblEventi SET Totale = (SELECT COUNT(*) FROM tblUtentiEventi WHERE `',
                          REPLACE(codice, '`', '``'), '` = ''SI'') WHERE evento = ?');
        SET @codice = codice;
        PREPARE comando FROM @sql;
        EXECUTE comando USING @codice;
        DEALLOCATE PREPARE comando;
    END LOOP;
    CLOSE eventi;
END //

DELIMITER ;

-- The account of Web.config's Rievocazioni connection string, and the first site admin, password admin,
-- stored as VG.HashPassword stores it.
CREATE USER IF NOT EXISTS 'AppUser'@'localhost';
ALTER USER 'AppUser'@'localhost' IDENTIFIED BY '<PASSWORD>';
GRANT ALL PRIVILEGES ON Rievocazioni.* TO 'AppUser'@'localhost';
CALL sp_Utenti(1, 'admin', 'Amministratore', 'Sito', 'oJ4FlTIKlewN2VjKqGIQQA==:2VIOptydgsLRl+E9NIPmljg55L6QojWPxPqPjpa8bM8=', 1, '');
