-- The Mail-In Lookup page's tables. Safe to run again.
CREATE EXTENSION IF NOT EXISTS pgcrypto;

CREATE TABLE IF NOT EXISTS accounts (
    user_id serial PRIMARY KEY,
    first_name text NOT NULL,
    last_name text NOT NULL,
    email text NOT NULL UNIQUE,
    password_hash text NOT NULL,
    security_question text NOT NULL DEFAULT '',
    security_answer text NOT NULL DEFAULT '',
    address text NOT NULL DEFAULT '',
    apartment_suite text NOT NULL DEFAULT '',
    city text NOT NULL DEFAULT '',
    state text NOT NULL DEFAULT '',
    zip text NOT NULL DEFAULT '',
    phone text NOT NULL DEFAULT ''
);

-- One row for each form that was mailed in; user_id is the account it is linked to.
CREATE TABLE IF NOT EXISTS mailin_submissions (
    id serial PRIMARY KEY,
    last_name text NOT NULL,
    zip text NOT NULL,
    phone text NOT NULL,
    user_id integer REFERENCES accounts
);
