print "Content-type: text/plain\n\nhello\n";
