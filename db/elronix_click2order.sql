-- The online-ordering database: its orders, read by clsCBEats. items holds the order's items as a
-- JSON array (see ItemsJSON and OrderInventory); customer_address is "street, city, state, zip".
CREATE DATABASE IF NOT EXISTS elronix_click2order;
USE elronix_click2order;

CREATE OR REPLACE TABLE orders (
  pkid INT AUTO_INCREMENT PRIMARY KEY, order_type VARCHAR(20), pickup_time DATETIME NULL,
  collect_amount DECIMAL(10,2), delivery_charge DECIMAL(10,2), net_tip DECIMAL(10,2), taxes DECIMAL(10,2),
  sub_total DECIMAL(10,2), total DECIMAL(10,2), promo_total DECIMAL(10,2), promo_name VARCHAR(45),
  payment_method VARCHAR(30), delivery_instructions TEXT, date_added DATETIME DEFAULT CURRENT_TIMESTAMP,
  customer_name VARCHAR(100), customer_telephone VARCHAR(30), customer_address VARCHAR(255),
  customer_email VARCHAR(100), items TEXT, status VARCHAR(20) NOT NULL DEFAULT 'new'
);
