# Stand-in for wordrep3.pl, outside code that can't be had here, written from its caller
# (F_WordRepExecutePerl): called with the input, the output, the table, a program file and the
# multi-line flag (True or False), it writes the program file as a Perl program that reads the
# input, applies each line of the table ("before／after" or "before<TAB>after"; # begins a comment)
# as a substitution, line by line or, with the flag True, across the whole text, and writes the
# output. A table line that Perl can't compile makes that program fail before it writes anything.
use strict;

my ($in, $out, $table, $program, $multi) = @ARGV;

sub quoted {
    my $text = shift;
    $text =~ s/([\\'])/\\$1/g;
    return "'$text'";
}

my $substitutions = '';
open(my $tableFile, '<', $table) or die "$table: $!";
while (my $line = <$tableFile>) {
    $line =~ s/^\xEF\xBB\xBF//;
    $line =~ s/\r?\n$//;
    next if $line eq '' || $line =~ /^#/;
    my ($before, $after) = split($line =~ /\xEF\xBC\x8F/ ? qr/\xEF\xBC\x8F/ : qr/\t/, $line, 2);
    $substitutions .= "    s/$before/" . ($after // '') . ($multi eq 'True' ? '/gm' : '/g') . ";\n";
}
close($tableFile);

open(my $programFile, '>', $program) or die "$program: $!";
print $programFile "open(IN, '<', ", quoted($in), ") or die \$!;\nmy \@text = <IN>;\nclose(IN);\n";
print $programFile "\@text = (join('', \@text));\n" if $multi eq 'True';
print $programFile "for (\@text) {\n$substitutions}\n";
print $programFile "open(OUT, '>', ", quoted($out), ") or die \$!;\nprint OUT \@text;\nclose(OUT);\n";
close($programFile);
