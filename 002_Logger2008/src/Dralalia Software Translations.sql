-- Dralalia Software Translations.mdb: the texts of Logger2008 and TR2008 in each language.
-- basTranslator reads it: Translations holds one row per Original text and one column per
-- language; Languages lists the languages (the row "Original" is skipped). Phrases not yet here
-- are added by gTR as they are used. The build turns this text into the SQLite file with sqlite3.
CREATE TABLE Languages (Language TEXT);
INSERT INTO Languages (Language) VALUES ('Original');
INSERT INTO Languages (Language) VALUES ('English');
INSERT INTO Languages (Language) VALUES ('Français');
INSERT INTO Languages (Language) VALUES ('Español');
INSERT INTO Languages (Language) VALUES ('Italiano');
CREATE TABLE Translations (Original TEXT, English TEXT, "Français" TEXT, "Español" TEXT, Italiano TEXT);
INSERT INTO Translations VALUES ('File', 'File', 'Fichier', 'Archivo', 'File');
INSERT INTO Translations VALUES ('New', 'New', 'Nouveau', 'Nuevo', 'Nuovo');
INSERT INTO Translations VALUES ('Open', 'Open', 'Ouvrir', 'Abrir', 'Apri');
INSERT INTO Translations VALUES ('Save', 'Save', 'Enregistrer', 'Guardar', 'Salva');
INSERT INTO Translations VALUES ('Save As', 'Save As', 'Enregistrer sous', 'Guardar como', 'Salva con nome');
INSERT INTO Translations VALUES ('Close', 'Close', 'Fermer', 'Cerrar', 'Chiudi');
INSERT INTO Translations VALUES ('Exit', 'Exit', 'Quitter', 'Salir', 'Esci');
INSERT INTO Translations VALUES ('Languages', 'Languages', 'Langues', 'Idiomas', 'Lingue');
INSERT INTO Translations VALUES ('Options', 'Options', 'Options', 'Opciones', 'Opzioni');
INSERT INTO Translations VALUES ('Tools', 'Tools', 'Outils', 'Herramientas', 'Strumenti');
INSERT INTO Translations VALUES ('Help', 'Help', 'Aide', 'Ayuda', 'Aiuto');
INSERT INTO Translations VALUES ('Quick Help', 'Quick Help', 'Aide rapide', 'Ayuda rápida', 'Guida rapida');
INSERT INTO Translations VALUES ('About', 'About', 'À propos', 'Acerca de', 'Informazioni');
INSERT INTO Translations VALUES ('Undo', 'Undo', 'Annuler', 'Deshacer', 'Annulla');
INSERT INTO Translations VALUES ('Redo', 'Redo', 'Rétablir', 'Rehacer', 'Ripeti');
INSERT INTO Translations VALUES ('Machine', 'Machine', 'Machine', 'Máquina', 'Macchina');
INSERT INTO Translations VALUES ('Robot', 'Robot', 'Robot', 'Robot', 'Robot');
INSERT INTO Translations VALUES ('Liftout', 'Lift-out', 'Élévateur', 'Elevador', 'Sollevatore');
INSERT INTO Translations VALUES ('Programs', 'Programs', 'Programmes', 'Programas', 'Programmi');
INSERT INTO Translations VALUES ('Messages', 'Messages', 'Messages', 'Mensajes', 'Messaggi');
INSERT INTO Translations VALUES ('Password', 'Password', 'Mot de passe', 'Contraseña', 'Password');
INSERT INTO Translations VALUES ('Cancel', 'Cancel', 'Annuler', 'Cancelar', 'Annulla');
INSERT INTO Translations VALUES ('Master Baskets', 'Master Baskets', 'Paniers maîtres', 'Cestas maestras', 'Cesti master');
