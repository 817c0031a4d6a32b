CREATE TABLE IF NOT EXISTS tblEvents (
    EventID bigint PRIMARY KEY,
    EventTitle varchar(200) NOT NULL,
    EventDetail text,
    EventDate timestamp,
    IsActive boolean NOT NULL DEFAULT false,
    CompanyID integer,
    EventImage varchar(300),
    Type varchar(50),
    IsLatest boolean NOT NULL DEFAULT false
);

-- The images that AddEventImages.aspx stores for an event; an event that has any is not deleted.
CREATE TABLE IF NOT EXISTS tblEventImages (
    EventImageID serial PRIMARY KEY,
    EventID bigint NOT NULL REFERENCES tblEvents (EventID),
    EventImage varchar(300) NOT NULL
);

CREATE TABLE IF NOT EXISTS tblActivityLog (
    LogID serial PRIMARY KEY,
    ActionTypeID integer NOT NULL,
    LogDesc text,
    UserName varchar(100),
    PageName varchar(300),
    LogDate timestamp NOT NULL DEFAULT now()
);
