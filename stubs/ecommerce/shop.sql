-- Stand-in for the database of the online shop that Ordinazioni > e-commerce (src/ecommerce*.vb)
-- works on. That database belongs to the shop's own web-shop server, which cannot be had here;
-- `./run db` loads this file into the database `shop` on the local MariaDB (user principale) when
-- that database is empty, and the form reaches it with host 127.0.0.1, database shop, user and
-- password principale and an empty table prefix.
-- Only the tables and columns that ecommerce*.vb reads and writes. The form reads the product,
-- category, product-category and file tables by column position after SELECT *, so their columns
-- stand at those positions; the positions it reads but never names hold unnamed filler columns
-- (colNN, NN = position) that nothing writes. Text that the form puts into its fields without a
-- check for Null is NOT NULL.
-- Rows: only what the shop holds before the program is used and what the form's queries need to
-- find: the root of the product categories ('Categorie'), the root of the manufacturers ('Brands')
-- and the tax categories, one for each VAT rate the program offers by default (IvaOpzioni: 0, 4,
-- 10, 22), named 'IVA n%' as the form looks them up, under their root ('taxation category').

-- Products. Read by position: 0 id, 2 name, 3 description, 4 quantity (-1 = not counted),
-- 5 code (the barcode, Merce.CODBAR), 12 tax category id, 17 weight, 19 weight unit,
-- 45 price without VAT, 51 the program's identifier (Merce.MultiBC).
CREATE TABLE hikashop_product (
  product_id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  col01 INT,
  product_name VARCHAR(255) NOT NULL DEFAULT '',
  product_description TEXT NOT NULL DEFAULT '',
  product_quantity INT NOT NULL DEFAULT 0,
  product_code VARCHAR(255) NOT NULL DEFAULT '',
  product_published TINYINT NOT NULL DEFAULT 0,
  product_type VARCHAR(255),
  col08 INT, col09 INT, col10 INT, col11 INT,
  product_tax_id INT NOT NULL DEFAULT 0,
  product_manufacturer_id INT NOT NULL DEFAULT 0,
  product_category_id INT NOT NULL DEFAULT 0,
  product_alias VARCHAR(255),
  product_page_title VARCHAR(255),
  product_weight DECIMAL(12,3) NOT NULL DEFAULT 0,
  product_meta_description TEXT,
  product_weight_unit VARCHAR(255) NOT NULL DEFAULT '',
  product_condition VARCHAR(255),
  col21 INT, col22 INT, col23 INT, col24 INT, col25 INT, col26 INT, col27 INT, col28 INT,
  col29 INT, col30 INT, col31 INT, col32 INT, col33 INT, col34 INT, col35 INT, col36 INT,
  col37 INT, col38 INT, col39 INT, col40 INT, col41 INT, col42 INT, col43 INT, col44 INT,
  product_sort_price DECIMAL(17,5) NOT NULL DEFAULT 0,
  col46 INT, col47 INT, col48 INT, col49 INT, col50 INT,
  product_multibc VARCHAR(255) NOT NULL DEFAULT ''
);

-- Categories of every kind, told apart by category_type ('product', 'manufacturer', 'tax').
-- Read by position: 0 id, 3 name.
CREATE TABLE hikashop_category (
  category_id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  category_parent_id INT NOT NULL DEFAULT 0,
  category_type VARCHAR(255),
  category_name VARCHAR(255) NOT NULL DEFAULT '',
  category_description TEXT,
  category_published TINYINT NOT NULL DEFAULT 0,
  category_ordering INT NOT NULL DEFAULT 0,
  category_left INT NOT NULL DEFAULT 0,
  category_right INT NOT NULL DEFAULT 0,
  category_depth INT NOT NULL DEFAULT 0,
  category_namekey VARCHAR(255),
  category_alias VARCHAR(255),
  category_page_title VARCHAR(255),
  category_access VARCHAR(255)
);

-- A product's category. Read by position: 1 the category id.
CREATE TABLE hikashop_product_category (
  product_category_id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  category_id INT NOT NULL,
  product_id INT NOT NULL
);

-- A product's price (without VAT) in a currency (1, the shop's own).
CREATE TABLE hikashop_price (
  price_id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  price_currency_id INT NOT NULL DEFAULT 0,
  price_product_id INT NOT NULL DEFAULT 0,
  price_value DECIMAL(17,5) NOT NULL DEFAULT 0
);

-- A product's pictures (file_type 'product', file_ref_id the product id). Read by position:
-- 0 id, 1 name, 3 the file's path under the site's upload folder.
CREATE TABLE hikashop_file (
  file_id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  file_name VARCHAR(255),
  file_type VARCHAR(255),
  file_path VARCHAR(255),
  file_ref_id INT NOT NULL DEFAULT 0
);

INSERT INTO hikashop_category (category_id, category_parent_id, category_type, category_name,
  category_published, category_depth, category_namekey, category_alias, category_page_title,
  category_access) VALUES
  (1, 0, 'tax', 'taxation category', 1, 1, 'tax', 'taxation-category', 'taxation category', 'all'),
  (2, 0, 'product', 'Categorie', 1, 1, 'product', 'categorie', 'Categorie', 'all'),
  (3, 0, 'manufacturer', 'Brands', 1, 1, 'manufacturer', 'brands', 'Brands', 'all'),
  (4, 1, 'tax', 'IVA 0%', 1, 2, 'tax_0', 'iva-0', 'IVA 0%', 'all'),
  (5, 1, 'tax', 'IVA 4%', 1, 2, 'tax_4', 'iva-4', 'IVA 4%', 'all'),
  (6, 1, 'tax', 'IVA 10%', 1, 2, 'tax_10', 'iva-10', 'IVA 10%', 'all'),
  (7, 1, 'tax', 'IVA 22%', 1, 2, 'tax_22', 'iva-22', 'IVA 22%', 'all');
