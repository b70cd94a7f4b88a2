-- BK35MENU: the menu-system database (SQLite). Schema only.
-- Staff who may sign in to the kiosk's exit and system test (fmAPLogin).
CREATE TABLE IF NOT EXISTS USERS (UserID TEXT PRIMARY KEY, UserName TEXT, Passwd TEXT);
