-- The schema of a programme catalogue (StreamProviders.WatStreamProvider): a SQLite file at the
-- path the program names for its channel. Categories are listed in rowid order; the programme
-- columns are read by position.
CREATE TABLE categories (
    name TEXT NOT NULL
);
CREATE TABLE programs (
    id TEXT NOT NULL,
    name TEXT NOT NULL,
    title TEXT NOT NULL,
    date TEXT NOT NULL,
    time TEXT NOT NULL,
    aired DATETIME NOT NULL, -- UTC
    duration INTEGER NOT NULL, -- seconds
    thumbnail TEXT NOT NULL,
    url TEXT NOT NULL,
    description TEXT NOT NULL,
    category TEXT NOT NULL
);
