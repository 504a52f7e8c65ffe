-- Tables that BussinessTier reads (PostgreSQL)
CREATE TABLE control_text (
    name       varchar(100) PRIMARY KEY,
    vn_text    varchar(500),
    en_text    varchar(500),
    file1      varchar(200),
    file2      varchar(200)
);

CREATE TABLE message_text (
    message_id varchar(100) PRIMARY KEY,
    vn_text    varchar(1000),
    en_text    varchar(1000),
    vn_caption varchar(200),
    en_caption varchar(200)
);

CREATE TABLE rights (
    right_value integer PRIMARY KEY,
    is_add      boolean NOT NULL DEFAULT false,
    is_edit     boolean NOT NULL DEFAULT false,
    is_delete   boolean NOT NULL DEFAULT false,
    is_print    boolean NOT NULL DEFAULT false
);

CREATE TABLE authorities (
    user_id     varchar(50)  NOT NULL,
    item_id     varchar(100) NOT NULL,
    right_value integer      NOT NULL,
    PRIMARY KEY (user_id, item_id)
);

CREATE TABLE company_info (
    company_name varchar(200),
    address      varchar(300),
    tax_code     varchar(20)
);

CREATE TABLE product (
    product_id     varchar(50) PRIMARY KEY,
    costing_method integer NOT NULL
);

CREATE TABLE receipt (
    store_id     varchar(50)    NOT NULL,
    product_id   varchar(50)    NOT NULL,
    receipt_date date           NOT NULL,
    quantity     numeric(18, 4) NOT NULL,
    amount       numeric(18, 4) NOT NULL
);
