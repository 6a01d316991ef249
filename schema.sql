-- The forum's two tables: topics, and posts (a thread's opening post has psRelTopId 0, a reply the opening post's psId).
CREATE TABLE IF NOT EXISTS forumTopics (
  bcId INT AUTO_INCREMENT PRIMARY KEY,
  bcTitle VARCHAR(255) NOT NULL DEFAULT '',
  bcDesc TEXT NOT NULL,
  bcOrder INT NOT NULL DEFAULT 0,
  bcLastUpdate DATETIME,
  bcLock TINYINT(1) NOT NULL DEFAULT 0
);
CREATE TABLE IF NOT EXISTS forumThreads (
  psId INT AUTO_INCREMENT PRIMARY KEY,
  psName VARCHAR(100) NOT NULL DEFAULT '',
  psEmail VARCHAR(100) NOT NULL DEFAULT '',
  psSubject VARCHAR(255) NOT NULL DEFAULT '',
  psPost TEXT NOT NULL,
  psDate DATETIME(6),
  psLastUpdate DATETIME(6),
  psIP VARCHAR(45) NOT NULL DEFAULT '',
  psViews INT NOT NULL DEFAULT 0,
  psRelBcId INT NOT NULL DEFAULT 0,
  psRelTopId INT NOT NULL DEFAULT 0
);
