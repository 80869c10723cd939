-- ErrorLog: rows written by WriteToErrorLogDB (business/ErrorRoutines.vb), one per logged error.
CREATE TABLE IF NOT EXISTS ErrorLog (
    ErrorLogID serial PRIMARY KEY,
    ErrorDate timestamp NOT NULL DEFAULT now(),
    Page varchar(255),
    Message text,
    LoginID varchar(255),
    SessionID varchar(100)
);
