-- Rows the example's form needs: captions, icons and the rights of user "demo" on FRM_EXAMPLE
INSERT INTO control_text (name, vn_text, en_text, file1, file2) VALUES
    ('btnAdd', 'Thêm', 'Add', 'Add.ico', NULL),
    ('btnEdit', 'Sửa', 'Edit', 'Edit.ico', NULL),
    ('btnDelete', 'Xóa', 'Delete', 'Delete.ico', NULL),
    ('btnPrint', 'In', 'Print', 'Print.ico', NULL),
    ('grpInfo', 'Thông tin khách hàng', 'Customer', NULL, NULL),
    ('lblName', 'Tên khách hàng', 'Customer name', NULL, NULL),
    ('colCode', 'Mã', 'Code', NULL, NULL),
    ('colName', 'Tên', 'Name', NULL, NULL)
ON CONFLICT (name) DO UPDATE SET vn_text = EXCLUDED.vn_text, en_text = EXCLUDED.en_text, file1 = EXCLUDED.file1, file2 = EXCLUDED.file2;
INSERT INTO rights (right_value, is_add, is_edit, is_delete, is_print) VALUES (1, true, true, false, false)
ON CONFLICT (right_value) DO UPDATE SET is_add = EXCLUDED.is_add, is_edit = EXCLUDED.is_edit, is_delete = EXCLUDED.is_delete, is_print = EXCLUDED.is_print;
INSERT INTO authorities (user_id, item_id, right_value) VALUES ('demo', 'FRM_EXAMPLE', 1)
ON CONFLICT (user_id, item_id) DO UPDATE SET right_value = EXCLUDED.right_value;
