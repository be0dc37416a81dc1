-- Schema and seed data of the step 2 page's database (PostgreSQL), loaded into a new database.

create table users (
    user_id uuid primary key default gen_random_uuid(),
    login_name varchar(100) not null unique,
    status int not null,                      -- UserLogin.Status: 1 = Active
    unique_identifier_id int not null unique
);

create table promotions (
    promotion_id int primary key,
    name varchar(100) not null,
    website_id int not null,
    status_id int not null                    -- 2 = open for redemption
);

-- Each row is one location of a dealer.
create table dealers (
    dealer_id int primary key,
    dealer_name varchar(100) not null,
    state varchar(2) not null,
    city varchar(100) not null,
    address varchar(200) not null
);

create table dealer_promotions (
    dealer_id int not null references dealers,
    promotion_id int not null references promotions,
    start_date date not null,
    end_date date not null,
    primary key (dealer_id, promotion_id)
);

create table tire_models (
    tire_model_id int primary key,
    promotion_id int not null references promotions,
    name varchar(100) not null
);

create table tire_sizes (
    tire_size_id int primary key,
    tire_model_id int not null references tire_models,
    size varchar(50) not null
);

create table vehicle_years (
    year_id int primary key,
    promotion_id int not null references promotions,
    year int not null
);

create table vehicle_makes (
    make_id int primary key,
    name varchar(100) not null
);

create table vehicle_models (
    model_id int primary key,
    make_id int not null references vehicle_makes,
    year_id int not null references vehicle_years,
    name varchar(100) not null
);

create table carts (
    cart_id serial primary key,
    user_id uuid references users,
    identifier_id int,
    promotion_id int not null,
    dealer_state varchar(2),
    dealer_city varchar(100),
    dealer_name varchar(100),
    dealer_id int not null,
    dealer_name_other varchar(100),
    invoice_number varchar(50),
    purchase_date date not null,
    tire_size_id int,
    tire_model_other varchar(100),
    tire_size_other varchar(50),
    vehicle_year_id int not null,
    vehicle_make_id int not null,
    vehicle_model_id int not null
);

create table profile_values (
    user_name varchar(100) not null,
    property_name varchar(100) not null,
    property_value text,
    primary key (user_name, property_name)
);

insert into users (login_name, status, unique_identifier_id) values
    ('alice', 1, 1001), ('bob', 1, 1002), ('carol', 1, 1003), ('dave', 1, 1004), ('erin', 1, 1005);

insert into promotions values
    (1, 'Spring Tire Rebate', 2, 2),
    (2, 'Winter Tire Savings', 2, 2),
    (3, 'Last Fall Rebate', 2, 1);

insert into dealers values
    (1, 'Tire Town', 'TX', 'Austin', '100 Congress Ave'),
    (2, 'Tire Town', 'TX', 'Austin', '200 Lamar Blvd'),
    (3, 'Tire Town', 'TX', 'Austin', '300 Guadalupe St'),
    (4, 'Wheel World', 'TX', 'Austin', '55 Oltorf St'),
    (5, 'Any Other Dealer', 'TX', 'Austin', 'Other dealer, not listed'),
    (6, 'Old Tire Shop', 'TX', 'Austin', '9 Red River St'),
    (7, 'Big D Tires', 'TX', 'Dallas', '1 Elm St'),
    (8, 'Tulsa Tire', 'OK', 'Tulsa', '12 Main St'),
    (9, 'Desert Tires', 'NM', 'Santa Fe', '4 Canyon Rd');

insert into dealer_promotions values
    (1, 1, '2000-01-01', '2099-12-31'), (2, 1, '2000-01-01', '2099-12-31'), (3, 1, '2000-01-01', '2099-12-31'),
    (4, 1, '2000-01-01', '2099-12-31'), (5, 1, '2000-01-01', '2099-12-31'), (6, 1, '2015-01-01', '2016-12-31'),
    (7, 1, '2000-01-01', '2099-12-31'), (8, 1, '2000-01-01', '2099-12-31'), (9, 2, '2000-01-01', '2099-12-31');

insert into tire_models values (1, 1, 'Trail Grip'), (2, 1, 'Highway Comfort'), (3, 2, 'Snow Master');

insert into tire_sizes values
    (1, 1, '225/65R17'), (2, 1, '245/70R16'), (3, 2, '205/55R16'), (4, 2, '215/60R16'), (5, 3, '195/65R15');

insert into vehicle_years values (1, 1, 2024), (2, 1, 2025), (3, 2, 2023);

insert into vehicle_makes values (1, 'Ford'), (2, 'Toyota'), (3, 'Honda');

insert into vehicle_models values
    (1, 1, 1, 'F-150'), (2, 1, 1, 'Escape'), (3, 2, 1, 'Camry'),
    (4, 3, 2, 'Civic'), (5, 2, 2, 'RAV4'), (6, 1, 3, 'Focus');
