CREATE TABLE IF NOT EXISTS appsettings (property TEXT PRIMARY KEY, value TEXT);
CREATE TABLE IF NOT EXISTS langtext (langid TEXT, code TEXT, text TEXT, PRIMARY KEY (langid, code));
